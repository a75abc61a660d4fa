' Builds the gear in the running Solid Edge session when Create is pressed, then closes the form,
' and draws three list views with custom owner-drawn cells. The click handler hides the form,
' calls CreatePart, and adds assembly relations only when the Guide setting equals seFalse. The
' three list views share one set of header, item and sub-item handlers, so they render the same
' way.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing.Imaging
Imports SEERModel.Utilities
Imports SEERCommon
Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        ' reference to Solid Edge
        Dim objSE As SolidEdge.Framework.Interop.Application = Nothing

        ' The form is hidden before any Solid Edge work and is closed afterwards whether creation
        ' succeeds or fails.
        Me.Hide()

        Try

            ' Attaches to an existing Solid Edge instance. If none is running, objSE stays Nothing
            ' and the catch shows no message.
            objSE = GetObject(, "SolidEdge.Application")

            CreatePart()

            If SpurGear.Guide.AssemblyRelation = SolidEdge.Constant.Interop.AssemblyRelationConstants.seFalse Then
                CreateAssemblyRelations()
            End If

        Catch ex As Exception
            ' The input error message appears only when the Solid Edge reference was obtained and
            ' its DisplayAlerts setting is on.
            If Not IsNothing(objSE) Then
                If objSE.DisplayAlerts Then
                    MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
                End If
            End If
        Finally
            Application.DoEvents()
            objSE = Nothing
        End Try

        Try
            ' Any exception raised while closing is swallowed.
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Paints one list-view cell, choosing colours from the form's BackColor brightness, computed
    ''' as 0.299R + 0.587G + 0.114B.
    ''' </summary>
    Private Sub Shared_DrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs)
        'get investment of background color
        Dim Investment = 0.299 * BackColor.R + 0.587 * BackColor.G + 0.114 * BackColor.B

        'setup text color with system foreground color as default
        Dim foreBrush = ForeColor

        'setup background brush
        Dim backBrush As Brush

        ' A white back colour gives 255, so every column gets the gray or highlight style. For
        ' (30,30,30) the value is 30, so only column 0 is styled and other cells use the form
        ' colours.
        If (e.ColumnIndex = 0) Or Investment > 128 Then
            If e.Item.Selected Then

                'set background color to Highlight color
                backBrush = New SolidBrush(System.Drawing.SystemColors.Highlight)

                'set text color to Highlight Text color
                foreBrush = SystemColors.HighlightText
            Else

                'set background color light gray
                backBrush = New SolidBrush(Color.FromArgb(232, 232, 232))
                foreBrush = Color.Black
            End If
        Else
            'set background color to control color
            backBrush = New SolidBrush(BackColor)
        End If

        'draw the background
        e.Graphics.FillRectangle(backBrush, e.Bounds)

        'draw the text
        TextRenderer.DrawText(e.Graphics, e.SubItem.Text, e.SubItem.Font, e.Bounds, foreBrush, TextFormatFlags.Default)

        backBrush.Dispose()

        'draw sub item seperator line
        Dim linePen = New Pen(Color.LightGray)
        ' Draws a light gray vertical separator one pixel inside the cell's right edge.
        e.Graphics.DrawLine(linePen, e.Bounds.Right - 1, e.Bounds.Top, e.Bounds.Right - 1, e.Bounds.Bottom)
        linePen.Dispose()
    End Sub

    Private Sub LVBacklashOutput_DrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) Handles LVSpan.DrawColumnHeader, LVChordalDim.DrawColumnHeader, LVBacklashOutput.DrawColumnHeader
        e.Graphics.FillRectangle(Brushes.LightBlue, e.Bounds)
        TextRenderer.DrawText(e.Graphics, e.Header.Text, e.Font, e.Bounds, Color.DarkBlue, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

    ''' <summary>
    ''' Only the background is painted here, because the text is drawn by the sub-item handler.
    ''' </summary>
    Private Sub LVBacklashOutput_DrawItem(ByVal sender As Object, ByVal e As DrawListViewItemEventArgs) Handles LVSpan.DrawItem, LVChordalDim.DrawItem, LVBacklashOutput.DrawItem
        e.DrawBackground()
    End Sub

    Private Sub LVBacklashOutput_DrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs) Handles LVSpan.DrawSubItem, LVChordalDim.DrawSubItem, LVBacklashOutput.DrawSubItem
        Call Shared_DrawSubItem(sender, e)
    End Sub

End Class
End Namespace
