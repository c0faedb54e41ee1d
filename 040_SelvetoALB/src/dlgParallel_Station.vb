' Lets the user set how many parallel stations one station has. The caller assigns the station
' through stn before showing the dialog, because Load reads its current count and name. OK, or
' Enter in the count box, validates the typed count, applies it to the station and redraws that
' station's node title on the balancing screen; the box accepts only digit and backspace
' keystrokes.
Imports Lassalle.Flow
Public Class dlgParallel_Station
    Private m_noOfParallelStation As Integer
    Private m_station As CD_Station
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' An empty box is read as one station.
        If (noOfParallelStation.Text.Length = 0) Then
            m_noOfParallelStation = 1
        Else
            m_noOfParallelStation = CInt(noOfParallelStation.Text)
        End If
        ' Counts above 9 or equal to 0 show a message and keep the dialog open; for example 12
        ' shows the limit text with %1 replaced by 9.
        If m_noOfParallelStation > 9 Then
            MsgBox(Replace(TT("Parallel Stations cannot be more than %1"), "%1", CStr(9)), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        ElseIf (m_noOfParallelStation = 0) Then
            MsgBox(TT("Parallel Stations cannot be 0"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK

            ' The count is stored on the station first so the redrawn title shows the new value.
            m_station.ArrangeParallelStationNumber(m_noOfParallelStation)

            Dim myNode As Lassalle.Flow.Node = oCV_Balancing.ScreenObjects.ItemByOID(m_station.sOID()).oNode_NET
            oCV_Balancing.lStationTitleFormat(myNode, m_station)
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub dlgParallel_Station_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        noOfParallelStation.Focus()
    End Sub

    Private Sub Parallel_Station_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A stored count of 0 is shown as 1.
        If m_station.NumberOfParallelStations <> 0 Then
            Me.noOfParallelStation.Text = CStr(m_station.NumberOfParallelStations)
        Else
            Me.noOfParallelStation.Text = "1"
        End If

        Call TW(Me, Me.ToolTip1)

        Me.txtStationName.Text = m_station.sName()
    End Sub

    Public Property noOfParallelStn() As Integer
        Get
            Return m_noOfParallelStation
        End Get
        Set(ByVal value As Integer)
            m_noOfParallelStation = value
        End Set
    End Property
    Public Property stn() As Object
        Get
            Return m_station
        End Get
        Set(ByVal value As Object)
            m_station = CType(value, CD_Station)
        End Set
    End Property

    Private Sub noOfParallelStation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles noOfParallelStation.KeyDown
        If e.KeyValue = Keys.Enter Then OK_Button_Click(sender, e)
    End Sub

    Private Sub noOfParallelStation_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles noOfParallelStation.KeyPress
        Dim ch As Short
        ch = Asc(e.KeyChar)
        Call gKeyCheckOK(noOfParallelStation, "1234567890" & ChrW(Keys.Back), 1, ch)
        ' Setting Handled when the check zeroes ch stops the rejected key from reaching the box.
        If ch = 0 Then e.Handled = True
    End Sub
End Class
