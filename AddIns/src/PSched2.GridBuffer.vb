Partial Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns on double buffering for the given grid so repaints are drawn off-screen first, which
    ''' reduces visible flicker when many rows refresh.
    ''' </summary>
    Private Sub SetDataGridViewBuffer(ByVal MyDataGridView As DataGridView)
        Dim dgvType As Type = MyDataGridView.[GetType]
        ' DoubleBuffered is a protected member of Control, so it is found through reflection with
        ' the Instance and NonPublic flags rather than set directly; GetType returns the grid's
        ' runtime type, and the inherited protected property is still visible to that lookup.
        Dim pi As System.Reflection.PropertyInfo = dgvType.GetProperty("DoubleBuffered", (System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic))
        pi.SetValue(MyDataGridView, True, Nothing)
    End Sub

End Class
