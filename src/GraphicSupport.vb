''' <summary>
''' Drawing helpers for the skinned controls: a greyed image, an aligned position and aligned text.
''' </summary>
Public Class GraphicSupport

    ''' <summary>
    ''' A greyed copy of the image, shown by a disabled control.
    ''' </summary>
    Public Shared Function GetDisabledImage(ByVal img As Image) As Image
        Return ToolStripRenderer.CreateDisabledImage(img)
    End Function

    ''' <summary>
    ''' Top-left point of an item of itemSize placed by align inside the area of areaSize at
    ''' origin, kept the four margins away from the area's edges.
    ''' </summary>
    Public Shared Function GetPointAligned(ByVal itemSize As Size, ByVal origin As Point, ByVal areaSize As Size, ByVal marginLeft As Integer, ByVal marginTop As Integer, ByVal marginRight As Integer, ByVal marginBottom As Integer, ByVal align As ContentAlignment) As Point
        Dim row As Integer = AlignRow(align)
        Dim column As Integer = AlignColumn(align)
        ' The spare room is shared out by halves: none of it before a left or top item, half
        ' before a centred one and all of it before a right or bottom one.
        Return New Point(origin.X + marginLeft + (areaSize.Width - marginLeft - marginRight - itemSize.Width) * column \ 2, _
                         origin.Y + marginTop + (areaSize.Height - marginTop - marginBottom - itemSize.Height) * row \ 2)
    End Function

    ''' <summary>
    ''' Draws the text inside the box (x, y, width, height) by align, in the colour, or greyed when
    ''' the control is not enabled.
    ''' </summary>
    Public Shared Sub WriteText(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal enabled As Boolean, ByVal align As ContentAlignment, ByVal color As Color, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        Dim box As New Rectangle(x, y, width, height)
        Using format As New StringFormat()
            ' Near, Center and Far are 0, 1 and 2, the same numbers as the row and column.
            format.Alignment = CType(AlignColumn(align), StringAlignment)
            format.LineAlignment = CType(AlignRow(align), StringAlignment)
            If enabled Then
                Using brush As New SolidBrush(color)
                    g.DrawString(text, font, brush, box, format)
                End Using
            Else
                ControlPaint.DrawStringDisabled(g, text, font, color, box, format)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' 0 for top, 1 for middle, 2 for bottom: each row of ContentAlignment is four bits higher.
    ''' </summary>
    Private Shared Function AlignRow(ByVal align As ContentAlignment) As Integer
        If align >= ContentAlignment.BottomLeft Then Return 2
        If align >= ContentAlignment.MiddleLeft Then Return 1
        Return 0
    End Function

    ''' <summary>
    ''' 0 for left, 1 for centre, 2 for right: within a row the values are 1, 2 and 4.
    ''' </summary>
    Private Shared Function AlignColumn(ByVal align As ContentAlignment) As Integer
        Return (CInt(align) >> (4 * AlignRow(align))) \ 2
    End Function

End Class
