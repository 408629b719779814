Imports IKS.DTM.PrivateFunctions

Namespace GUI.Measurement
''' <summary>
''' The measured values, read from the device on open and by Update. Function argument layout: 0
''' level, 1 distance, 2 signal quality, 3 output value of the analog input block, 4 its status; a
''' grid row each.
''' </summary>
Public Class CProfibusMeasurement
    Inherits CParameterPanel

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "Measurement", False)
    End Sub

End Class
End Namespace
