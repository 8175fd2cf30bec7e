Imports LorlaVel.POSConnector
Imports LorlaVel.VSFramework
Imports LorlaVel.POSConnector.RMS
Imports Div.RMS.LineItemInquiry
Imports LorlaVel.VSFramework.Legacy
Imports LorlaVel.POSConnector.Core

Partial Public Class LineItemInquiryHookImpl
    Inherits BaseHookImpl

End Class
