''' <summary>
''' The frame's window: the DTM's GUI control, the list of functions, About, and the printed results.
''' </summary>
Public Class CFrameWindow
    Inherits Form

    Private ReadOnly m_Dtm As Object
    ''' <summary>
    ''' Host of the GUI controls that opened functions return; MFrame.Show places them in it.
    ''' </summary>
    Private ReadOnly m_GUI As New pa45d001_1_00.CDtmGUIControl
    Private WithEvents lstFunctions As New ListBox
    Private WithEvents btnOpen As New Button With {.Text = "Open"}
    Private WithEvents btnAbout As New Button With {.Text = "About"}
    Private ReadOnly txtOutput As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .ReadOnly = True}

    Public Sub New(ByVal a_Dtm As Object, ByVal a_Functions As IEnumerable(Of String))
        m_Dtm = a_Dtm
        Text = "Frame - " & m_GUI.AssemblyName
        ClientSize = New Size(1100, 800)
        m_GUI.Location = New Point(0, 0)
        lstFunctions.SetBounds(784, 8, 308, 560)
        btnOpen.SetBounds(784, 572, 150, 28)
        btnAbout.SetBounds(942, 572, 150, 28)
        txtOutput.SetBounds(0, 648, 1092, 148)
        ' Each name listed here is later passed unchanged to MFrame.Run.
        lstFunctions.Items.AddRange(a_Functions.ToArray())
        Controls.AddRange(New Control() {m_GUI, lstFunctions, btnOpen, btnAbout, txtOutput})
    End Sub

    ''' <summary>
    ''' Runs the selected function on a button click or a double-click; with nothing selected it
    ''' does nothing.
    ''' </summary>
    Private Sub OpenFunction(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpen.Click, lstFunctions.DoubleClick
        If lstFunctions.SelectedItem Is Nothing Then Exit Sub
        Try
            Dim l_Result As Object = MFrame.Run(CStr(lstFunctions.SelectedItem))
            ' A GUI control is shown inside m_GUI; any other result is printed as text to the
            ' output box and the console.
            If TypeOf l_Result Is IExternGUIControl Then
                MFrame.Show(m_GUI, CType(l_Result, IExternGUIControl))
            Else
                txtOutput.AppendText(CStr(l_Result) & vbCrLf)
                Console.WriteLine(l_Result)
            End If
        Catch ex As Exception
            ' Any exception from running or showing is printed in full rather than thrown, so the
            ' window stays usable.
            txtOutput.AppendText(ex.ToString() & vbCrLf)
            Console.WriteLine(ex)
        End Try
    End Sub

    Private Sub btnAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAbout.Click
        ' m_Dtm is typed Object, so this call is bound late, at run time.
        m_Dtm.AboutDialog()
    End Sub

End Class
