' Adds one shared CMethods entry that wraps the caller's arguments and environment in a control.
Imports System.Windows.Forms

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart

Imports CAnsiCFormatter
Imports IKS.DTM.PrivateFunctions

Partial Public Class CMethods
    ''' <summary>
    ''' The returned object is always a new CUpDownEmptySpectrum instance.
    ''' </summary>
    Public Shared Function EmptySpectrumUpDownload(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
        Return New CUpDownEmptySpectrum(a_args, a_env)
    End Function
End Class
