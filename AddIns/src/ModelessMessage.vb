Option Strict On
Option Explicit On

''' <summary>
''' Shows a message with the given title and opacity, and closes it on OK or after a set number of
''' seconds. Load starts a one-second timer, and each tick counts toward the duration.
''' </summary>
Public Class ModelessMessage

    Dim SecondsToRun As Integer
    Dim SecondsElapsed As Integer

    Sub New(ByVal TextToDisplay As String, ByVal TitleToDisplay As String, ByVal OpacityValue As Double, ByVal DesiredDisplaySeconds As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Opacity = OpacityValue
        Me.Text = TitleToDisplay
        Me.TextBox1.Text = TextToDisplay

        SecondsToRun = DesiredDisplaySeconds
        SecondsElapsed = 0

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        Me.Close()

    End Sub

    Private Sub ModelessMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Timer1.Start()

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        SecondsElapsed += 1
        ' Because the test is greater-than, a duration of 3 closes the form on the fourth tick. A
        ' duration of 0 closes it on the first tick.
        If SecondsElapsed > SecondsToRun Then
            Me.Close()
        End If

    End Sub

End Class
