''' <summary>
''' A list of values with check boxes, OK and Cancel (gDialogs.ShowCheckListBox).
''' </summary>
Friend Class dlgCheckList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckOnClick lets one click toggle an item. With IntegralHeight off, the docked list fills
    ''' its space exactly instead of shrinking to whole rows.
    ''' </summary>
    Friend WithEvents lstItems As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .IntegralHeight = False}
    Friend WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Width = 80}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Width = 80}

    Friend Sub New(ByVal items As ArrayList, ByVal checkedItems As ArrayList, ByVal title As String)
        ' In a RightToLeft flow the first control added sits at the right edge, so Cancel ends up
        ' rightmost with OK to its left.
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        pnlButtons.Controls.Add(btnCancel)
        pnlButtons.Controls.Add(btnOK)
        Me.Text = title
        Me.Size = New Size(340, 400)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        ' The list is added before the button panel. Docking is laid out from the last control
        ' back, so the panel takes the bottom strip first and the Fill list gets only the space
        ' above it.
        Me.Controls.Add(lstItems)
        Me.Controls.Add(pnlButtons)
        For Each item As Object In items
            ' An item starts checked when checkedItems holds an equal value. A Nothing
            ' checkedItems leaves every item unchecked.
            lstItems.Items.Add(item, checkedItems IsNot Nothing AndAlso checkedItems.Contains(item))
        Next
    End Sub

    ''' <summary>The checked values, in list order.</summary>
    Friend Function CheckedValues() As ArrayList
        ' CheckedItems follows the list's order, not the order of checkedItems. Copying it gives
        ' the caller a list detached from the control.
        Return New ArrayList(lstItems.CheckedItems)
    End Function

End Class
