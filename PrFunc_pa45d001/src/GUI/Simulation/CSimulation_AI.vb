Imports IKS.DTM.PrivateFunctions

Namespace GUI.Simulation
''' <summary>
''' Simulation of the analog input block: Write sends the edited simulation values to the device.
''' Function argument layout: 0 simulation (0 off, 1 on), 1 simulated value, 2 simulated status; a
''' grid row each.
''' </summary>
Public Class CSimulation_AI
    Inherits CParameterPanel

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "Simulation", True)
    End Sub

End Class
End Namespace
