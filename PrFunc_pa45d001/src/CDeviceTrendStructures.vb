''' <summary>
''' The data a trend view exchanges with its container (see IDeviceTrendContainer and
''' IDeviceTrendControl).
''' </summary>
Public Class CDeviceTrendStructures

    Public Structure SNumericalData
        Dim Value As Double
    End Structure

    Public Structure SAnalogSignal
        Dim Value As Double
    End Structure

    ''' <summary>The X axis: a scale and a value, as IErrorTrend's XScale and XValue.</summary>
    Public Structure SXAxisConfigData
        Dim Scale As Double
        Dim Value As Double
    End Structure

End Class
