''' <summary>
''' One settings row: name, number box, track bar, range and the value shown. CValue is the raw
''' register value; the number box shows CValue / CNTScale with CNumPoint decimals, the track bar
''' the raw value. Any change, from either input or from code, sets CValue, updates the other
''' input and CView, then raises CValueChange, so a page's handler may still overwrite CView.
''' </summary>
Public Class EditConfig_
    Public Enum CVType
        正常显示
        显示时间
    End Enum

    Public Event CValueChange(ByVal sender As Object, ByVal e As EventArgs)

    Private m_Value As Long
    Private m_Scale As Long = 1
    Private m_Unit As String = ""
    Private m_Style As CVType = CVType.正常显示
    Private m_NumMove, m_RangeMove As Long
    ' Set while the inputs are moved from code, so their change events are not taken as edits.
    Private Updating As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property CName() As String
        Get
            Return LblName.Text
        End Get
        Set(ByVal value As String)
            LblName.Text = value
        End Set
    End Property

    Public Property CUnit() As String
        Get
            Return m_Unit
        End Get
        Set(ByVal value As String)
            m_Unit = value
            ShowValue()
        End Set
    End Property

    Public Property CRange() As String
        Get
            Return LblRange.Text
        End Get
        Set(ByVal value As String)
            LblRange.Text = value
        End Set
    End Property

    Public Property CView() As String
        Get
            Return LblView.Text
        End Get
        Set(ByVal value As String)
            LblView.Text = value
        End Set
    End Property

    Public Property CViewStyle() As CVType
        Get
            Return m_Style
        End Get
        Set(ByVal value As CVType)
            m_Style = value
            ShowValue()
        End Set
    End Property

    ''' <summary>
    ''' The raw register value. Setting it from code always refreshes both inputs and CView and
    ''' raises CValueChange, even when the value is unchanged.
    ''' </summary>
    Public Property CValue() As Long
        Get
            Return m_Value
        End Get
        Set(ByVal value As Long)
            SetValue(value, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Divisor from the raw value to the number shown: 10 shows 503 as 50.3. 0 is taken as 1.
    ''' </summary>
    Public Property CNTScale() As Long
        Get
            Return m_Scale
        End Get
        Set(ByVal value As Long)
            m_Scale = IIf(value = 0, 1, value)
            ShowValue()
        End Set
    End Property

    Public Property CNumRightMove() As Long
        Get
            Return m_NumMove
        End Get
        Set(ByVal value As Long)
            NumValue.Left += value - m_NumMove
            m_NumMove = value
        End Set
    End Property

    Public Property CRangeRightMove() As Long
        Get
            Return m_RangeMove
        End Get
        Set(ByVal value As Long)
            LblRange.Left += value - m_RangeMove
            m_RangeMove = value
        End Set
    End Property

    Public Property CNumIncrement() As Double
        Get
            Return NumValue.Increment
        End Get
        Set(ByVal value As Double)
            NumValue.Increment = value
        End Set
    End Property

    Public Property CNumMax() As Double
        Get
            Return NumValue.Maximum
        End Get
        Set(ByVal value As Double)
            NumValue.Maximum = value
            ShowValue()
        End Set
    End Property

    Public Property CNumMin() As Double
        Get
            Return NumValue.Minimum
        End Get
        Set(ByVal value As Double)
            NumValue.Minimum = value
            ShowValue()
        End Set
    End Property

    Public Property CNumPoint() As Double
        Get
            Return NumValue.DecimalPlaces
        End Get
        Set(ByVal value As Double)
            NumValue.DecimalPlaces = value
            ShowValue()
        End Set
    End Property

    Public Property CTrackMax() As Double
        Get
            Return TrkValue.Maximum
        End Get
        Set(ByVal value As Double)
            TrkValue.Maximum = value
            ShowValue()
        End Set
    End Property

    Public Property CTrackMin() As Double
        Get
            Return TrkValue.Minimum
        End Get
        Set(ByVal value As Double)
            TrkValue.Minimum = value
            ShowValue()
        End Set
    End Property

    ''' <summary>
    ''' Stores the value, moves the inputs other than source to it, refreshes CView and raises
    ''' CValueChange.
    ''' </summary>
    Private Sub SetValue(ByVal value As Long, ByVal source As Control)
        m_Value = value
        ShowValue(source)
        RaiseEvent CValueChange(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Puts the value into the inputs, each held within its own range, and writes CView from
    ''' CViewStyle.
    ''' </summary>
    Private Sub ShowValue(Optional ByVal source As Control = Nothing)
        Updating = True
        Try
            If source IsNot NumValue Then
                NumValue.Value = Math.Min(NumValue.Maximum, Math.Max(NumValue.Minimum, CDec(m_Value) / m_Scale))
            End If
            If source IsNot TrkValue Then
                TrkValue.Value = Math.Min(TrkValue.Maximum, Math.Max(TrkValue.Minimum, m_Value))
            End If
        Finally
            Updating = False
        End Try
        If m_Style = CVType.显示时间 Then
            LblView.Text = DisTime(m_Value, 1 / m_Scale)
        Else
            LblView.Text = Format(m_Value / m_Scale, "F" & NumValue.DecimalPlaces) & m_Unit
        End If
    End Sub

    Private Sub NumValue_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NumValue.ValueChanged
        If Updating Then Exit Sub
        SetValue(Math.Round(NumValue.Value * m_Scale), NumValue)
    End Sub

    Private Sub TrkValue_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TrkValue.ValueChanged
        If Updating Then Exit Sub
        SetValue(TrkValue.Value, TrkValue)
    End Sub
End Class
