' Empty class that declares no members, state or behavior.
Imports LorlaVel.VSFramework

Public Class MembershipHandler
End Class
