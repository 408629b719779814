Imports IKS.DTM.PrivateFunctions

''' <summary>
''' Settings of the conversion of level to volume: Write sends the edited settings to the device.
''' Function argument layout: 0 conversion type (0 linear, 1 table), 1 table size, 2 volume unit, 3
''' full-scale volume; a grid row each.
''' </summary>
Public Class CMethodConversionSetup
    Inherits GUI.CParameterPanel

    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env, "ConversionSetup", True)
    End Sub

End Class
