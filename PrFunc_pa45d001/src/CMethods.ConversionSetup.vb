' Adds one shared factory entry to the partial CMethods class.
Imports System.Windows.Forms

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart

Imports CAnsiCFormatter
Imports IKS.DTM.PrivateFunctions

Partial Public Class CMethods
    ''' <summary>
    ''' Each call constructs a fresh CMethodConversionSetup, passing both parameters straight
    ''' through.
    ''' </summary>
    Public Shared Function ConversionSetup(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
        Return New CMethodConversionSetup(a_args, a_env)
    End Function
End Class
