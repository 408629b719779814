' Stand-in for the ComponentOne grid (C1.Win.C1FlexGrid), which no registry serves: a control over a
' DataGridView with the members the panels use. Row 0 holds the column headers.
Namespace C1.Win.C1FlexGrid

    Public Enum HighLightEnum
        Never
        Always
    End Enum

    Public Enum TextAlignEnum
        LeftCenter
        CenterCenter
        RightCenter
    End Enum

    Public Class CellStyle
        Public Property TextAlign() As TextAlignEnum
    End Class

    Public Class CellStyleCollection
        Private ReadOnly m_Styles As New Dictionary(Of String, CellStyle)

        ''' <summary>A new style named a_Name, copied from a_BasedOn.</summary>
        Public Function Add(ByVal a_Name As String, ByVal a_BasedOn As CellStyle) As CellStyle
            Dim l_Style As New CellStyle
            l_Style.TextAlign = a_BasedOn.TextAlign
            m_Styles(a_Name) = l_Style
            Return l_Style
        End Function

        Default Public ReadOnly Property Item(ByVal a_Name As String) As CellStyle
            Get
                If Not m_Styles.ContainsKey(a_Name) Then m_Styles(a_Name) = New CellStyle
                Return m_Styles(a_Name)
            End Get
        End Property
    End Class

    Public Class CellRange
        Private ReadOnly m_Grid As C1FlexGrid
        Private ReadOnly m_Row1, m_Col1, m_Row2, m_Col2 As Integer

        Friend Sub New(ByVal a_Grid As C1FlexGrid, ByVal a_Row1 As Integer, ByVal a_Col1 As Integer, ByVal a_Row2 As Integer, ByVal a_Col2 As Integer)
            m_Grid = a_Grid
            m_Row1 = a_Row1 : m_Col1 = a_Col1 : m_Row2 = a_Row2 : m_Col2 = a_Col2
        End Sub

        Public WriteOnly Property Style() As CellStyle
            Set(ByVal a_Style As CellStyle)
                ' Setting Style copies only the style's alignment onto each cell, once. A later
                ' change to that style does not reach these cells, unlike the real grid, which
                ' assigns the style object itself to the range.
                For l_Row As Integer = m_Row1 To m_Row2
                    For l_Col As Integer = m_Col1 To m_Col2
                        m_Grid.View.Rows(l_Row - 1).Cells(l_Col).Style.Alignment = C1FlexGrid.ToAlignment(a_Style.TextAlign)
                    Next
                Next
            End Set
        End Property
    End Class

    Public Class Column
        Private ReadOnly m_Column As DataGridViewColumn
        Friend Sub New(ByVal a_Column As DataGridViewColumn)
            m_Column = a_Column
        End Sub
        Public Property Width() As Integer
            Get
                Return m_Column.Width
            End Get
            Set(ByVal a_Value As Integer)
                m_Column.Width = a_Value
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly m_View As DataGridView
        Friend Sub New(ByVal a_View As DataGridView)
            m_View = a_View
        End Sub
        Default Public ReadOnly Property Item(ByVal a_Index As Integer) As Column
            Get
                Return New Column(m_View.Columns(a_Index))
            End Get
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return m_View.ColumnCount
            End Get
        End Property
    End Class

    ''' <summary>The rows, the header row 0 counted.</summary>
    Public Class RowCollection
        Private ReadOnly m_View As DataGridView
        Friend Sub New(ByVal a_View As DataGridView)
            m_View = a_View
        End Sub
        Public Property Count() As Integer
            Get
                Return m_View.RowCount + 1
            End Get
            Set(ByVal a_Value As Integer)
                m_View.RowCount = a_Value - 1
            End Set
        End Property
        Public Sub Add()
            m_View.Rows.Add()
        End Sub
        Public Property DefaultSize() As Integer
            Get
                Return m_View.RowTemplate.Height
            End Get
            Set(ByVal a_Value As Integer)
                m_View.RowTemplate.Height = a_Value
            End Set
        End Property
        ''' <summary>
        ''' MinSize is only stored here and changes no row height, whereas the real grid keeps rows
        ''' from shrinking below it.
        ''' </summary>
        Public Property MinSize() As Integer
    End Class

    Public Class C1FlexGrid
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Friend ReadOnly View As New DataGridView
        Private ReadOnly m_Styles As New CellStyleCollection
        Private m_StyleInfo As String = ""
        Private m_ExtendLastCol As Boolean

        Public Sub New()
            View.Dock = DockStyle.Fill
            View.AllowUserToAddRows = False
            View.AllowUserToDeleteRows = False
            View.RowHeadersVisible = False
            View.BackgroundColor = Color.White
            Controls.Add(View)
        End Sub

        Default Public Property Item(ByVal a_Row As Integer, ByVal a_Col As Integer) As Object
            Get
                If a_Row = 0 Then Return View.Columns(a_Col).HeaderText
                Return View.Rows(a_Row - 1).Cells(a_Col).Value
            End Get
            Set(ByVal a_Value As Object)
                If a_Row = 0 Then
                    View.Columns(a_Col).HeaderText = CStr(a_Value)
                Else
                    View.Rows(a_Row - 1).Cells(a_Col).Value = a_Value
                End If
            End Set
        End Property

        Public ReadOnly Property Rows() As RowCollection
            Get
                Return New RowCollection(View)
            End Get
        End Property

        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return New ColumnCollection(View)
            End Get
        End Property

        Public ReadOnly Property Styles() As CellStyleCollection
            Get
                Return m_Styles
            End Get
        End Property

        ''' <summary>The column widths, comma-separated; their number sets the column count.</summary>
        Public Property ColumnInfo() As String
            Get
                Dim l_Widths As New List(Of String)
                For Each l_Column As DataGridViewColumn In View.Columns
                    l_Widths.Add(l_Column.Width.ToString())
                Next
                Return String.Join(",", l_Widths.ToArray())
            End Get
            Set(ByVal a_Value As String)
                Dim l_Widths() As String = a_Value.Split(","c)
                View.ColumnCount = l_Widths.Length
                For l_Index As Integer = 0 To l_Widths.Length - 1
                    View.Columns(l_Index).Width = CInt(l_Widths(l_Index))
                    View.Columns(l_Index).SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                ExtendLastCol = m_ExtendLastCol
            End Set
        End Property

        ''' <summary>Styles as "Name=TextAlign" entries split by ";"; Normal is every cell's, Fixed the headers'.</summary>
        Public Property StyleInfo() As String
            Get
                Return m_StyleInfo
            End Get
            Set(ByVal a_Value As String)
                m_StyleInfo = a_Value
                ' Only "Name=TextAlign" entries separated by ";" are read here. The real grid's
                ' StyleInfo uses its own Name{Element:Value;} syntax and carries more than
                ' alignment.
                For Each l_Entry As String In a_Value.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim l_Parts() As String = l_Entry.Split("="c)
                    m_Styles(l_Parts(0).Trim()).TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), l_Parts(1).Trim()), TextAlignEnum)
                Next
                View.DefaultCellStyle.Alignment = ToAlignment(m_Styles("Normal").TextAlign)
                View.ColumnHeadersDefaultCellStyle.Alignment = ToAlignment(m_Styles("Fixed").TextAlign)
            End Set
        End Property

        Public Property ExtendLastCol() As Boolean
            Get
                Return m_ExtendLastCol
            End Get
            Set(ByVal a_Value As Boolean)
                m_ExtendLastCol = a_Value
                ExtendLast()
            End Set
        End Property

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            ExtendLast()
        End Sub

        ''' <summary>With ExtendLastCol, the last column grows into the width the others leave.</summary>
        Private Sub ExtendLast()
            If Not m_ExtendLastCol OrElse View.ColumnCount = 0 Then Exit Sub
            Dim l_Width As Integer = ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 2
            For l_Index As Integer = 0 To View.ColumnCount - 2
                l_Width -= View.Columns(l_Index).Width
            Next
            If l_Width > View.Columns(View.ColumnCount - 1).Width Then View.Columns(View.ColumnCount - 1).Width = l_Width
        End Sub

        ''' <summary>
        ''' HighLight is only stored and has no effect on the view, while in the real grid it
        ''' decides when the selection is drawn highlighted.
        ''' </summary>
        Public Property HighLight() As HighLightEnum

        Public Property ScrollBars() As ScrollBars
            Get
                Return View.ScrollBars
            End Get
            Set(ByVal a_Value As ScrollBars)
                View.ScrollBars = a_Value
            End Set
        End Property

        Public Function GetCellRange(ByVal a_Row1 As Integer, ByVal a_Col1 As Integer, ByVal a_Row2 As Integer, ByVal a_Col2 As Integer) As CellRange
            Return New CellRange(Me, a_Row1, a_Col1, a_Row2, a_Col2)
        End Function

        ''' <summary>The style of a data cell, as its alignment stands.</summary>
        Public Function GetCellStyle(ByVal a_Row As Integer, ByVal a_Col As Integer) As CellStyle
            ' This always returns a new style built from the cell's present alignment, never
            ' Nothing, and changing it does not alter the cell. The real grid returns the cell's
            ' own assigned style, or Nothing when the cell has none.
            Dim l_Style As New CellStyle
            Select Case View.Rows(a_Row - 1).Cells(a_Col).InheritedStyle.Alignment
                Case DataGridViewContentAlignment.MiddleCenter : l_Style.TextAlign = TextAlignEnum.CenterCenter
                Case DataGridViewContentAlignment.MiddleRight : l_Style.TextAlign = TextAlignEnum.RightCenter
            End Select
            Return l_Style
        End Function

        Friend Shared Function ToAlignment(ByVal a_Align As TextAlignEnum) As DataGridViewContentAlignment
            Select Case a_Align
                Case TextAlignEnum.CenterCenter : Return DataGridViewContentAlignment.MiddleCenter
                Case TextAlignEnum.RightCenter : Return DataGridViewContentAlignment.MiddleRight
            End Select
            Return DataGridViewContentAlignment.MiddleLeft
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            View.SuspendLayout()
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            View.ResumeLayout()
        End Sub

    End Class

End Namespace
