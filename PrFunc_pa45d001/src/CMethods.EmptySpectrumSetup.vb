' Supplies a shared CMethods factory returning an IExternGUIControl built from arguments and
' environment.
Imports System.Windows.Forms

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart

Imports CAnsiCFormatter
Imports IKS.DTM.PrivateFunctions

Partial Public Class CMethods
    ''' <summary>
    ''' A new CMethodEmptySpectrumSetup_2 is created on every call, and nothing is cached.
    ''' </summary>
    Public Shared Function EmptySpectrumSetup_2(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
        Return New CMethodEmptySpectrumSetup_2(a_args, a_env)
    End Function
End Class
