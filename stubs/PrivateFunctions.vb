' Stand-in for the vendor DTM framework's private-functions contract (IKS.DTM.PrivateFunctions):
' the interfaces and enumerations through which the frame hands a private function its arguments,
' its environment and the device communication. Only the members the project calls.
Namespace IKS.DTM.PrivateFunctions

    ''' <summary>Where the frame took an argument's value from.</summary>
    Public Enum TDataSource
        ODS
        Device
    End Enum

    ''' <summary>What the frame is doing when it calls a function.</summary>
    Public Enum TCurrentAction
        None
        GoOnline
    End Enum

    <Flags()> _
    Public Enum TTreeItemFlags
        titNone = 0
        titVisible = 1
    End Enum

    Public Enum TValidateType
        None
        SingleDevice
        vtOpenConnection
    End Enum

    ''' <summary>A and rccRawData are one value under the two names the files use.</summary>
    Public Enum TResponseCodeClass
        A = 0
        rccRawData = 0
        rccDevice = 1
    End Enum

    Public Interface IFunctionArgument
        ReadOnly Property ID() As String
        ReadOnly Property Name() As String
        ReadOnly Property CommunicationItem() As String
        ''' <summary>The kind of value; "unit" marks a PROFIBUS PA unit code.</summary>
        ReadOnly Property ArgumentType() As String
        ReadOnly Property DefaultValue() As String
        ReadOnly Property DataSource() As TDataSource
        Property Value() As String
        Property IntValue() As Integer
        Property DoubleValue() As Double
        Property TreeItemFlags() As TTreeItemFlags
    End Interface

    Public Interface ICommunicationItemEventArgs
        ReadOnly Property Item() As String
        ReadOnly Property ResponseCodeClass() As TResponseCodeClass
        ReadOnly Property ResponseCode() As Byte()
    End Interface

    Public Interface IReadItemEventArgs
        Inherits ICommunicationItemEventArgs
        ReadOnly Property Value() As String
        ReadOnly Property IntValue() As Integer
    End Interface

    ''' <summary>Asynchronous access to the device: every request is answered by one of the events.</summary>
    Public Interface ICommunication
        Function openConnection(ByVal a_type As TValidateType) As Boolean
        Sub closeConnection()
        Sub readAsync(ByVal a_item As String)
        Sub readAsyncGroup(ByVal a_items() As String)
        Sub writeAsync(ByVal a_item As String, ByVal a_value As String)
        Sub writeAsyncGroup(ByVal a_items() As String, ByVal a_values() As String)
        Sub abortAllAsync()
        Event ReadAsyncEvent(ByVal a_args As IReadItemEventArgs)
        Event WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Event ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
    End Interface

    Public Interface IAppEnvironment
        ReadOnly Property Language() As String
        ReadOnly Property CurrentAction() As TCurrentAction
        ReadOnly Property Communication() As ICommunication
        Function ShowMessage(ByVal a_text As String, ByVal a_caption As String, ByVal a_buttons As MessageBoxButtons, _
                             ByVal a_icon As MessageBoxIcon, ByVal a_defaultButton As MessageBoxDefaultButton) As DialogResult
    End Interface

    ''' <summary>A panel that a private function hands to the frame to show.</summary>
    Public Interface IExternGUIControl
        Function Close() As Boolean
        Sub SetLanguage(ByVal a_lng As String)
    End Interface

End Namespace
