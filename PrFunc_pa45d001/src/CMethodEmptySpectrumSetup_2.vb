Imports IKS.DTM.PrivateFunctions

''' <summary>
''' Settings of the recording of the empty spectrum: Write sends the edited settings to the device.
''' Function argument layout: 0 recording distance, 1 recording mode, 2 gain, 3 number of points; a
''' grid row each.
''' </summary>
Public Class CMethodEmptySpectrumSetup_2
    Inherits GUI.CParameterPanel

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "EmptySpectrumSetup", True)
    End Sub

End Class
