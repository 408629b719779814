' Stand-in for the vendor's GUI library (JALDETO.GUI): the base of the private-function panels, which
' reads and writes its arguments through ICommunication, the dictionary translator, the style-guide
' colours and the button control.
Imports IKS.DTM.PrivateFunctions

Namespace JALDETO.GUI

    ''' <summary>
    ''' Base of a panel handed to the frame. ReadFromDevice and WriteToDevice send one request per
    ''' argument that has a communication item and raise CommTransactionsFinished when all are
    ''' answered, or CommTransactionsFinishedWithError at the first error answer.
    ''' </summary>
    Public Class CJaldetoAuxPrivateGUIComm
        Inherits UserControl
        Implements IExternGUIControl

        Private m_Args() As IFunctionArgument
        Private m_Env As IAppEnvironment
        Private WithEvents m_Comm As ICommunication
        Private m_Translator As CJaldetoPrivateGUITranslator
        Private ReadOnly m_Pending As New List(Of IFunctionArgument)
        Private m_Writing As Boolean

        Public Event CommTransactionsFinished()
        Public Event CommTransactionsFinishedWithError(ByVal a_args As ICommunicationItemEventArgs)
        Public Event UpdateDataToExternalControlFinished()

        Public Sub New()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            m_Args = a_args
            m_Env = a_env
            m_Comm = a_env.Communication
            m_Translator = New CJaldetoPrivateGUITranslator(a_env)
        End Sub

        Public ReadOnly Property FunctionArguments() As IFunctionArgument()
            Get
                Return m_Args
            End Get
        End Property

        Public ReadOnly Property AppEnvironment() As IAppEnvironment
            Get
                Return m_Env
            End Get
        End Property

        Public ReadOnly Property ICommunication() As ICommunication
            Get
                Return m_Comm
            End Get
        End Property

        Public ReadOnly Property Translator() As CJaldetoPrivateGUITranslator
            Get
                Return m_Translator
            End Get
        End Property

        Public Overridable Function Close() As Boolean Implements IExternGUIControl.Close
            m_Pending.Clear()
            m_Comm = Nothing
            Return True
        End Function

        Public Overridable Sub SetLanguage(ByVal a_lng As String) Implements IExternGUIControl.SetLanguage
            m_Translator.RunTranslation(a_lng)
        End Sub

        Protected Sub ReadFromDevice(ByVal a_args() As IFunctionArgument)
            StartTransaction(a_args, False)
        End Sub

        Protected Sub WriteToDevice(ByVal a_args() As IFunctionArgument)
            StartTransaction(a_args, True)
        End Sub

        Private Sub StartTransaction(ByVal a_args() As IFunctionArgument, ByVal a_Write As Boolean)
            m_Writing = a_Write
            m_Pending.Clear()
            For Each l_Arg As IFunctionArgument In a_args
                If l_Arg.CommunicationItem <> "" Then m_Pending.Add(l_Arg)
            Next
            If m_Pending.Count = 0 Then
                RaiseEvent CommTransactionsFinished()
                Exit Sub
            End If
            ' The device may answer before the call returns, so the list is walked from a copy
            ' and the walk stops once the transaction has ended.
            For Each l_Arg As IFunctionArgument In m_Pending.ToArray()
                If Not m_Pending.Contains(l_Arg) Then Continue For
                If a_Write Then
                    m_Comm.writeAsync(l_Arg.CommunicationItem, l_Arg.Value)
                Else
                    m_Comm.readAsync(l_Arg.CommunicationItem)
                End If
                If m_Pending.Count = 0 Then Exit For
            Next
        End Sub

        ''' <summary>Takes the answered arguments off the pending list; True when one was on it.</summary>
        Private Function Answered(ByVal a_Item As String, ByVal a_Value As String) As Boolean
            Dim l_Found As Boolean = False
            For Each l_Arg As IFunctionArgument In m_Pending.ToArray()
                If l_Arg.CommunicationItem = a_Item Then
                    If a_Value IsNot Nothing Then l_Arg.Value = a_Value
                    m_Pending.Remove(l_Arg)
                    l_Found = True
                End If
            Next
            Return l_Found
        End Function

        Private Sub m_Comm_ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles m_Comm.ReadAsyncEvent
            If m_Writing OrElse Not Answered(a_args.Item, a_args.Value) Then Exit Sub
            If m_Pending.Count = 0 Then RaiseEvent CommTransactionsFinished()
        End Sub

        Private Sub m_Comm_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.WriteAsyncEvent
            If Not m_Writing OrElse Not Answered(a_args.Item, Nothing) Then Exit Sub
            If m_Pending.Count = 0 Then RaiseEvent CommTransactionsFinished()
        End Sub

        Private Sub m_Comm_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles m_Comm.ErrorAsyncEvent
            If Not Answered(a_args.Item, Nothing) Then Exit Sub
            m_Pending.Clear()
            RaiseEvent CommTransactionsFinishedWithError(a_args)
        End Sub

    End Class

    ''' <summary>
    ''' Texts by key from dictionary files beside the assemblies: NAME.LANGUAGE.dic, one "key=text"
    ''' a line ("\n" stands for a line break, "#" starts a comment). A missing file is skipped and a
    ''' missing key answers the key itself.
    ''' </summary>
    Public Class CJaldetoPrivateGUITranslator

        Private ReadOnly m_Env As IAppEnvironment
        Private ReadOnly m_Files As New List(Of String)
        Private ReadOnly m_Entries As New Dictionary(Of String, String)

        Public Sub New(ByVal a_env As IAppEnvironment)
            m_Env = a_env
        End Sub

        Public Sub AddDictionaryFile(ByVal a_Name As String)
            If Not m_Files.Contains(a_Name) Then m_Files.Add(a_Name)
        End Sub

        Public Sub RunTranslation(ByVal a_Language As String)
            m_Entries.Clear()
            For Each l_Name As String In m_Files
                Dim l_Path As String = FindFile(l_Name & "." & a_Language & ".dic")
                If l_Path Is Nothing Then Continue For
                For Each l_Line As String In System.IO.File.ReadAllLines(l_Path)
                    Dim l_Pos As Integer = l_Line.IndexOf("="c)
                    If l_Line.StartsWith("#") OrElse l_Pos < 1 Then Continue For
                    m_Entries(l_Line.Substring(0, l_Pos).Trim()) = l_Line.Substring(l_Pos + 1).Replace("\n", vbCrLf)
                Next
            Next
        End Sub

        Public Function GetEntry(ByVal a_Key As String) As String
            Dim l_Text As String = Nothing
            If m_Entries.TryGetValue(a_Key, l_Text) Then Return l_Text
            Return a_Key
        End Function

        Private Shared Function FindFile(ByVal a_FileName As String) As String
            Dim l_Folders As New List(Of String)
            l_Folders.Add(AppDomain.CurrentDomain.BaseDirectory)
            For Each l_Assembly As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                If l_Assembly.IsDynamic OrElse l_Assembly.Location = "" Then Continue For
                l_Folders.Add(System.IO.Path.GetDirectoryName(l_Assembly.Location))
            Next
            For Each l_Folder As String In l_Folders
                Dim l_Path As String = System.IO.Path.Combine(l_Folder, a_FileName)
                If System.IO.File.Exists(l_Path) Then Return l_Path
            Next
            Return Nothing
        End Function

    End Class

    Public Class CStyleGuideColors
        Public Shared ReadOnly COLOR_NAVIGATION As Color = Color.FromArgb(203, 225, 241)
        Public Shared ReadOnly COLOR_BACK_APP_AREA As Color = Color.FromArgb(230, 241, 250)
    End Class

End Namespace

Namespace JALDETO.GUI.Controls

    Public Class CJaldetoButton
        Inherits Button

        ''' <summary>True when the button stands on a white parent.</summary>
        Public Property ParentBackColorWhite() As Boolean

        ''' <summary>The dictionary key of the button's text, where it has one.</summary>
        Public Property TranslatorKey() As String

    End Class

End Namespace
