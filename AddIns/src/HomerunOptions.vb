Option Strict On
Option Explicit On

''' <summary>
''' Collects the options for drawing homeruns and hands them to the caller through properties after
''' the form closes. OK copies the multiplier text and the homeruns-only choice into fields and
''' clears the cancel flag. Cancel only sets the cancel flag, so callers should check SelectedCancel
''' before using the other values. The offset properties read the controls directly, so they return
''' whatever text is in them, whichever button closed the form. The offset checkbox switches its
''' labels and text boxes between enabled and disabled.
''' </summary>
Public Class HomerunOptions

    ''' <summary>
    ''' Multiplier stays Nothing unless OK was clicked, and Cancelled is False until Cancel is
    ''' clicked.
    ''' </summary>
    Dim Multiplier As String, HomerunsOnly As Boolean, Cancelled As Boolean

    ''' <summary>
    ''' Returns the multiplier exactly as typed, such as the default "1.0". No parsing or range
    ''' check happens here.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property SelectedMultiplier() As String

        Get
            Return Multiplier
        End Get

        Set(ByVal value As String)

        End Set

    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property SelectedHomerunsOnly() As Boolean

        Get
            Return HomerunsOnly
        End Get

        Set(ByVal value As Boolean)

        End Set

    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property SelectedCancel() As Boolean

        Get
            Return Cancelled
        End Get

        Set(ByVal value As Boolean)

        End Set

    End Property

    ''' <summary>
    ''' When this is False, OffsetX and OffsetY still return text, which is the designer defaults
    ''' "1.4" and "0" unless the boxes were edited while enabled.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property OverrideOffset() As Boolean

        Get
            Return CheckBoxEnableOffset.Checked
        End Get

        Set(ByVal value As Boolean)

        End Set

    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property OffsetX() As String

        Get
            Return TextBoxOffsetX.Text
        End Get

        Set(ByVal value As String)

        End Set

    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property OffsetY() As String

        Get
            Return TextBoxOffsetY.Text
        End Get

        Set(ByVal value As String)

        End Set

    End Property

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Multiplier = TextBoxMultiplier.Text
        ' The group has only these two radio buttons, so False here means wiring and homeruns.
        HomerunsOnly = RadioButtonHomeRunsOnly.Checked
        Cancelled = False
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Cancelled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The offset controls start disabled in the designer, and their enabled state follows the
    ''' checkbox from then on.
    ''' </summary>
    Private Sub CheckBoxEnableOffset_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxEnableOffset.CheckedChanged
        Label8.Enabled = CheckBoxEnableOffset.Checked
        Label11.Enabled = CheckBoxEnableOffset.Checked
        TextBoxOffsetX.Enabled = CheckBoxEnableOffset.Checked
        TextBoxOffsetY.Enabled = CheckBoxEnableOffset.Checked
    End Sub

End Class
