Partial Class fMain

    ''' <summary>
    ''' The licence label's two lines ("TRIAL VERSION" over "N Days Remaining") need more than the
    ''' designer's 27 px, and Mono draws no line that does not fully fit, so the label grows to its text.
    ''' </summary>
    Private Sub lblLicense_TextChanged(sender As Object, e As EventArgs) Handles lblLicense.TextChanged
        lblLicense.Height = Math.Max(lblLicense.Height, TextRenderer.MeasureText(lblLicense.Text, lblLicense.Font).Height + 4)
    End Sub

End Class
