' Provides the shared CMethods factory entry that hands caller arguments and environment to
' CExportImport_3.
Imports System.Windows.Forms

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart

Imports CAnsiCFormatter
Imports IKS.DTM.PrivateFunctions

Partial Public Class CMethods
    ''' <summary>
    ''' Nothing is checked here, so null arguments reach the constructor as given.
    ''' </summary>
    Public Shared Function ExportImport_3(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
        Return New CExportImport_3(a_args, a_env)
    End Function
End Class
