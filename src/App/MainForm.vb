''' <summary>
''' The library's example: one form with each control. OK, the form's accept button, writes the
''' three boxes' values into the label.
''' </summary>
Public Class MainForm
    Inherits Form

    Friend TimeBox As New DateTimeBox
    Friend DateBox As New DateTimeBox
    Friend YearFirstBox As New DateTimeBox
    Friend Combo As New RSCombo
    Friend WithEvents OkButton As New XPButton
    Friend ValuesLabel As New Label

    <STAThread()> Public Shared Sub Main()
        Application.Run(New MainForm)
    End Sub

    Public Sub New()
        Text = "DrareRen.Controls"
        ClientSize = New Size(300, 240)

        TimeBox.DateTimeFormat = Stencils.HHMM12
        TimeBox.DelimiterChar = ":"
        TimeBox.SetBounds(12, 12, 120, 20)
        DateBox.DateTimeFormat = Stencils.DDMMYYYY
        DateBox.UseDateTimePicker = True
        DateBox.SetBounds(12, 42, 120, 20)
        YearFirstBox.DateTimeFormat = Stencils.YYYYMMDD
        YearFirstBox.SetBounds(12, 72, 120, 20)

        Combo.Items.AddRange(New Object() {"Morning", "Afternoon", "Evening"})
        Combo.SetBounds(12, 102, 120, 21)

        OkButton.Text = "&OK"
        OkButton.Location = New Point(12, 134)
        AcceptButton = OkButton

        ValuesLabel.SetBounds(12, 166, 276, 60)

        Controls.AddRange(New Control() {TimeBox, DateBox, YearFirstBox, Combo, OkButton, ValuesLabel})
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        ' Alt+O and Enter click without moving the focus; taking it leaves the box being typed in, so its text is taken.
        OkButton.Focus()
        ValuesLabel.Text = TimeBox.DateTimeValue & vbCrLf & DateBox.DateTimeValue & vbCrLf & YearFirstBox.DateTimeValue
    End Sub

End Class
