Imports IKS.DTM.PrivateFunctions

Namespace GUI.Alarms
''' <summary>
''' The alarm limits and alarm states of the analog input block, read from the device on open and
''' by Update. Function argument layout: 0 high-high limit, 1 high limit, 2 low limit, 3 low-low
''' limit, 4 alarm hysteresis, 5 alarm summary; a grid row each.
''' </summary>
Public Class CAlarms_2
    Inherits CParameterPanel

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "Alarms", False)
    End Sub

End Class
End Namespace
