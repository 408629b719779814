' Stand-in for the host: the FDT frame's side of the private functions, which the frame (not this
' project) provides: its environment, its function arguments, and a simulated device behind
' ICommunication.
Imports System.Globalization
Imports IKS.DTM.PrivateFunctions

Namespace FrameHost

    ''' <summary>One argument of a function call, as the frame fills it from its data.</summary>
    Public Class CFunctionArgument
        Implements IFunctionArgument

        Public Sub New(ByVal a_ID As String, ByVal a_Name As String, ByVal a_CommunicationItem As String, ByVal a_Value As String, _
                       ByVal a_DefaultValue As String, ByVal a_ArgumentType As String, ByVal a_DataSource As TDataSource)
            ID = a_ID
            Name = a_Name
            CommunicationItem = a_CommunicationItem
            Value = a_Value
            DefaultValue = a_DefaultValue
            ArgumentType = a_ArgumentType
            DataSource = a_DataSource
            TreeItemFlags = TTreeItemFlags.titVisible
        End Sub

        Public Property ID() As String Implements IFunctionArgument.ID
        Public Property Name() As String Implements IFunctionArgument.Name
        Public Property CommunicationItem() As String Implements IFunctionArgument.CommunicationItem
        Public Property ArgumentType() As String Implements IFunctionArgument.ArgumentType
        Public Property DefaultValue() As String Implements IFunctionArgument.DefaultValue
        Public Property DataSource() As TDataSource Implements IFunctionArgument.DataSource
        Public Property Value() As String Implements IFunctionArgument.Value
        Public Property TreeItemFlags() As TTreeItemFlags Implements IFunctionArgument.TreeItemFlags

        ''' <summary>The value as a whole number; text that is no number counts as 0.</summary>
        Public Property IntValue() As Integer Implements IFunctionArgument.IntValue
            Get
                Return CInt(Math.Round(DoubleValue))
            End Get
            Set(ByVal a_Value As Integer)
                Value = a_Value.ToString(CultureInfo.InvariantCulture)
            End Set
        End Property

        Public Property DoubleValue() As Double Implements IFunctionArgument.DoubleValue
            Get
                Dim l_Value As Double
                Double.TryParse(Value, NumberStyles.Float, CultureInfo.InvariantCulture, l_Value)
                Return l_Value
            End Get
            Set(ByVal a_Value As Double)
                Value = a_Value.ToString("R", CultureInfo.InvariantCulture)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The frame's environment. ShowMessage shows a message box; once Answer is set, it prints the
    ''' message instead and returns that answer.
    ''' </summary>
    Public Class CAppEnvironment
        Implements IAppEnvironment

        Public Sub New(ByVal a_Communication As ICommunication)
            Communication = a_Communication
        End Sub

        Public Property Language() As String = "en" Implements IAppEnvironment.Language
        Public Property CurrentAction() As TCurrentAction Implements IAppEnvironment.CurrentAction
        Public Property Communication() As ICommunication Implements IAppEnvironment.Communication
        Public Property Answer() As DialogResult = DialogResult.None
        ''' <summary>The text of the last message shown.</summary>
        Public Property LastMessage() As String

        Public Function ShowMessage(ByVal a_text As String, ByVal a_caption As String, ByVal a_buttons As MessageBoxButtons, _
                                    ByVal a_icon As MessageBoxIcon, ByVal a_defaultButton As MessageBoxDefaultButton) As DialogResult _
                                    Implements IAppEnvironment.ShowMessage
            LastMessage = a_text
            If Answer = DialogResult.None Then Return MessageBox.Show(a_text, a_caption, a_buttons, a_icon, a_defaultButton)
            Console.WriteLine("[{0}] {1} -> {2}", a_caption, a_text, Answer)
            Return Answer
        End Function

    End Class

    Public Class CItemEventArgs
        Implements IReadItemEventArgs

        Public Sub New(ByVal a_Item As String, ByVal a_Value As String, ByVal a_Class As TResponseCodeClass, ByVal a_Code() As Byte)
            Item = a_Item
            Value = a_Value
            ResponseCodeClass = a_Class
            ResponseCode = a_Code
        End Sub

        Public Property Item() As String Implements ICommunicationItemEventArgs.Item
        Public Property ResponseCodeClass() As TResponseCodeClass Implements ICommunicationItemEventArgs.ResponseCodeClass
        Public Property ResponseCode() As Byte() Implements ICommunicationItemEventArgs.ResponseCode
        Public Property Value() As String Implements IReadItemEventArgs.Value

        Public ReadOnly Property IntValue() As Integer Implements IReadItemEventArgs.IntValue
            Get
                Dim l_Value As Double
                Double.TryParse(Value, NumberStyles.Float, CultureInfo.InvariantCulture, l_Value)
                Return CInt(Math.Round(l_Value))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A simulated device: one value per communication item. A read answers the value, a write
    ''' stores it, an unknown item answers ErrorAsyncEvent, and a command item carries a written
    ''' command out at once and reads 0 again. Made on a thread with a Windows Forms message loop,
    ''' it answers through that loop, as a frame does; else it answers before the call returns.
    ''' </summary>
    Public Class CSimulatedDevice
        Implements ICommunication

        Private ReadOnly m_Values As New Dictionary(Of String, String)
        Private ReadOnly m_Commands As New List(Of String)
        Private ReadOnly m_Context As System.Threading.SynchronizationContext
        Private m_Generation As Integer

        Public Event ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Implements ICommunication.ReadAsyncEvent
        Public Event WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Implements ICommunication.WriteAsyncEvent
        Public Event ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Implements ICommunication.ErrorAsyncEvent

        Public Sub New()
            If TypeOf System.Threading.SynchronizationContext.Current Is WindowsFormsSynchronizationContext Then
                m_Context = System.Threading.SynchronizationContext.Current
            End If
        End Sub

        Public Sub SetItem(ByVal a_Item As String, ByVal a_Value As String, ByVal a_IsCommand As Boolean)
            SyncLock m_Values
                m_Values(a_Item) = If(a_IsCommand, "0", a_Value)
                If a_IsCommand AndAlso Not m_Commands.Contains(a_Item) Then m_Commands.Add(a_Item)
            End SyncLock
        End Sub

        ''' <summary>The item's value, Nothing for an unknown item.</summary>
        Public Function GetItem(ByVal a_Item As String) As String
            Dim l_Value As String = Nothing
            SyncLock m_Values
                m_Values.TryGetValue(a_Item, l_Value)
            End SyncLock
            Return l_Value
        End Function

        Public Function openConnection(ByVal a_type As TValidateType) As Boolean Implements ICommunication.openConnection
            Return True
        End Function

        Public Sub closeConnection() Implements ICommunication.closeConnection
        End Sub

        Public Sub readAsync(ByVal a_item As String) Implements ICommunication.readAsync
            Dim l_Value As String = GetItem(a_item)
            Answer(Sub()
                       If l_Value Is Nothing Then
                           RaiseEvent ErrorAsyncEvent(UnknownItem(a_item))
                       Else
                           RaiseEvent ReadAsyncEvent(New CItemEventArgs(a_item, l_Value, TResponseCodeClass.A, New Byte() {1}))
                       End If
                   End Sub)
        End Sub

        Public Sub readAsyncGroup(ByVal a_items() As String) Implements ICommunication.readAsyncGroup
            For Each l_Item As String In a_items
                readAsync(l_Item)
            Next
        End Sub

        Public Sub writeAsync(ByVal a_item As String, ByVal a_value As String) Implements ICommunication.writeAsync
            Dim l_Known As Boolean
            SyncLock m_Values
                l_Known = m_Values.ContainsKey(a_item)
                If l_Known AndAlso Not m_Commands.Contains(a_item) Then m_Values(a_item) = a_value
            End SyncLock
            Answer(Sub()
                       If l_Known Then
                           RaiseEvent WriteAsyncEvent(New CItemEventArgs(a_item, a_value, TResponseCodeClass.A, New Byte() {1}))
                       Else
                           RaiseEvent ErrorAsyncEvent(UnknownItem(a_item))
                       End If
                   End Sub)
        End Sub

        Public Sub writeAsyncGroup(ByVal a_items() As String, ByVal a_values() As String) Implements ICommunication.writeAsyncGroup
            For l_Index As Integer = 0 To a_items.Length - 1
                writeAsync(a_items(l_Index), a_values(l_Index))
            Next
        End Sub

        ''' <summary>Answers not yet given are dropped.</summary>
        Public Sub abortAllAsync() Implements ICommunication.abortAllAsync
            System.Threading.Interlocked.Increment(m_Generation)
        End Sub

        Private Shared Function UnknownItem(ByVal a_Item As String) As CItemEventArgs
            Return New CItemEventArgs(a_Item, Nothing, TResponseCodeClass.rccDevice, New Byte() {1})
        End Function

        Private Sub Answer(ByVal a_Raise As Action)
            If m_Context Is Nothing Then
                a_Raise()
                Exit Sub
            End If
            Dim l_Generation As Integer = m_Generation
            m_Context.Post(Sub(a_State As Object)
                               If l_Generation = m_Generation Then a_Raise()
                           End Sub, Nothing)
        End Sub

    End Class

End Namespace
