' Contract for a pluggable trend control that is given an IDeviceTrendContainer to read data from,
' is told to refresh, apply settings, change language or close, and exposes a configuration user
' control.
Imports JALDETO.GUI
Public Interface IDeviceTrendControl

    ReadOnly Property ControlName() As String
    ReadOnly Property Caption() As String
    ReadOnly Property MenuEntry() As String
    ReadOnly Property ConfigControl() As System.Windows.Forms.UserControl

    Sub SetTrendContainer(ByVal a_Container As IDeviceTrendContainer)
    Sub UpdateControl()
    Sub Close()
    Sub SetLanguage(ByVal a_Translator As CJaldetoPrivateGUITranslator)
    Sub UpdateControlSettings()

    ''' <summary>
    ''' Passes the new x-axis configuration to whoever handles the event.
    ''' </summary>
    Event ScaleChanged(ByVal a_ScaleInfo As CDeviceTrendStructures.SXAxisConfigData)

End Interface
