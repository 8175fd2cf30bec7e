Imports lorlaVel.Client
Imports lorlaVel.Objects
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.VSFramework
