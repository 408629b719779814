''' <summary>
''' A progress bar: the bar in Panel1 fills the part of Value between StartValue and EndValue, and
''' lblPercent shows that part in percent when ShowPercents (PercentText when not PercentAutoCalc).
''' </summary>
Public Class CProgressBar

    Private m_StartValue As Integer
    ''' <summary>
    ''' With StartValue 0 and EndValue 100 by default, Value reads directly as a percent until the
    ''' range is changed.
    ''' </summary>
    Private m_EndValue As Integer = 100
    Private m_Value As Integer
    Private m_PercentAutoCalc As Boolean = True
    Private m_PercentText As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Properties"

    Public Property StartValue() As Integer
        Get
            Return m_StartValue
        End Get
        Set(ByVal a_Value As Integer)
            m_StartValue = a_Value
            UpdateBar()
        End Set
    End Property

    Public Property EndValue() As Integer
        Get
            Return m_EndValue
        End Get
        Set(ByVal a_Value As Integer)
            m_EndValue = a_Value
            UpdateBar()
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return m_Value
        End Get
        Set(ByVal a_Value As Integer)
            m_Value = a_Value
            UpdateBar()
        End Set
    End Property

    Public Property PB_BackColor() As Color
        Get
            Return Panel1.BackColor
        End Get
        Set(ByVal a_Value As Color)
            Panel1.BackColor = a_Value
        End Set
    End Property

    Public Property PB_ForeColor() As Color
        Get
            Return pnlBar.BackColor
        End Get
        Set(ByVal a_Value As Color)
            pnlBar.BackColor = a_Value
        End Set
    End Property

    Public Property PercentAutoCalc() As Boolean
        Get
            Return m_PercentAutoCalc
        End Get
        Set(ByVal a_Value As Boolean)
            m_PercentAutoCalc = a_Value
            UpdateBar()
        End Set
    End Property

    Public Property PercentText() As String
        Get
            ' Returns the label's text, not m_PercentText, so while PercentAutoCalc is on it reads
            ' back the computed text, such as "40%".
            Return lblPercent.Text
        End Get
        Set(ByVal a_Value As String)
            m_PercentText = a_Value
            UpdateBar()
        End Set
    End Property

    Public Property ShowPercents() As Boolean
        Get
            Return lblPercent.Visible
        End Get
        Set(ByVal a_Value As Boolean)
            ' Only hides or shows the label; UpdateBar keeps setting its text while it is hidden.
            lblPercent.Visible = a_Value
        End Set
    End Property

    ''' <summary>The filled part in percent, 0 to 100.</summary>
    Private ReadOnly Property Percent() As Integer
        Get
            ' An empty or inverted range shows an empty bar and keeps the division below from
            ' dividing by zero.
            If m_EndValue <= m_StartValue Then Return 0
            ' 100L makes the product a Long so a wide range can't overflow Integer, and the clamp
            ' shows a full or empty bar outside the range: Start 20, End 70, Value 40 gives 20 *
            ' 100 \ 50 = 40.
            Return CInt(Math.Max(0, Math.Min(100, (m_Value - m_StartValue) * 100L \ (m_EndValue - m_StartValue))))
        End Get
    End Property

#End Region

    Public Sub SetValue(ByVal a_Value As Integer)
        Value = a_Value
    End Sub

    Public Sub SetValue(ByVal a_Value As Integer, ByVal a_StartValue As Integer, ByVal a_EndValue As Integer)
        ' The fields are set directly so that UpdateBar runs once, through Value, with the new
        ' range already in place.
        m_StartValue = a_StartValue
        m_EndValue = a_EndValue
        Value = a_Value
    End Sub

    Private Sub UpdateBar()
        ' Multiplying before the integer division keeps precision: a client width of 250 at 40
        ' percent gives 10000 \ 100 = 100 pixels.
        pnlBar.Width = Panel1.ClientSize.Width * Percent \ 100
        lblPercent.Text = If(m_PercentAutoCalc, Percent & "%", m_PercentText)
    End Sub

    Private Sub Panel1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Resize
        ' The bar width depends on Panel1's width, so it is recomputed whenever the panel resizes.
        UpdateBar()
    End Sub

End Class
