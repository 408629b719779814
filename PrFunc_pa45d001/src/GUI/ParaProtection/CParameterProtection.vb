Imports IKS.DTM.PrivateFunctions

Namespace GUI.ParaProtection
''' <summary>
''' Parameter protection: Write sends the edited writable protection settings to the device. Function
''' argument layout: 0 hardware write protection (read only), 1 software write locking (0 unlocked,
''' 2457 locked), 2 local operation (0 disabled, 1 enabled); a grid row each.
''' </summary>
Public Class CParameterProtection
    Inherits CParameterPanel

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "ParaProtection", True)
    End Sub

    ''' <summary>Writes arguments 1 and 2 only: the hardware write protection is read only.</summary>
    Protected Overrides Sub WriteValues()
        WriteRows(1, 2)
    End Sub

End Class
End Namespace
