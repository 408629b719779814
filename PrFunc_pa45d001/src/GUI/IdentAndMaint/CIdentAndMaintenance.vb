Imports IKS.DTM.PrivateFunctions

Namespace GUI.IdentAndMaint
''' <summary>
''' Identification and maintenance data, read from the device on open and by Update. Function
''' argument layout: 0 manufacturer ID, 1 order number, 2 serial number, 3 hardware revision, 4
''' software revision, 5 revision counter, 6 profile ID; a grid row each.
''' </summary>
Public Class CIdentAndMaintenance
    Inherits CParameterPanel

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "IdentAndMaint", False)
    End Sub

End Class
End Namespace
