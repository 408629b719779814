''' <summary>
''' Lets a trend control fetch numerical data, analog signals and timestamps by index, report a
''' named control's closing, and get the application path.
''' </summary>
Public Interface IDeviceTrendContainer

    Function GetNumericalData(ByVal a_Index As Integer) As CDeviceTrendStructures.SNumericalData
    Function GetAnalogSignal(ByVal a_Index As Integer) As CDeviceTrendStructures.SAnalogSignal
    Function GetTimeStamp(ByVal a_Index As Integer) As Date

    Sub OnControlClosed(ByVal a_Name As String)

    Function GetApplicationPath() As String

End Interface
