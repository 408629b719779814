''' <summary>
''' Contract for a view of boolean flag trends over time, with two ways to feed it. DrawErrorTrends
''' takes a whole collection at once: shared timestamps plus named, typed flag series. Otherwise
''' clear, setTrends, add and startNewRecord supply trends and states incrementally. The x scale and
''' value are properties, and ScaleChanged reports scale changes.
''' </summary>
Public Interface IErrorTrend

    Structure st_ErrorTrend
        Dim [Type] As MConst.eFlagType
        Dim Name As String
        Dim Values() As Boolean
    End Structure

    Structure st_ErrorTrendCollection
        Dim TimeStamps() As Date
        Dim ErrorTrends() As st_ErrorTrend
    End Structure

    Sub DrawErrorTrends(ByVal a_ErrorTrendCollection As st_ErrorTrendCollection)

    Event ScaleChanged(ByVal a_Scale As Double, ByVal a_Value As Double)

    Property XScale() As Double
    Property XValue() As Double

    Sub clear()
    Sub add(ByVal a_TimeStamp As Date, ByVal a_States() As Boolean)
    Sub startNewRecord()
    Sub setTrends(ByVal a_Names() As String, ByVal a_FlagTypes() As MConst.eFlagType)
    Sub setMode(ByVal a_Mode As MConst.eAxisMode)
End Interface
