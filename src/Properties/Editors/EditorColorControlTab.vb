' Custom painting for the three tabs of a color editor: standard, recent and custom colors. Each
' Paint handler draws only when its panel's parent Tag holds that tab's number, 1, 2 or 3. It then
' outlines the panel, draws the colorsHighlight image inside a 3-pixel margin, and writes the
' tab's caption from the resources over a filled 70 by 15 box.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Properties.Editors
Public Class EditorColorControlTab
    Private _borderColor As Color = Color.Silver


    Private _borderHighlightColor As Color = Color.LightSteelBlue
    Private Sub standardColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles standardColor.Paint
        If standardColor.Parent.Tag = 1 Then 'The tab is active
            Dim g As Graphics = e.Graphics

            Using p = New Pen(_borderHighlightColor)
                ' DrawRectangle's outline spans Width + 1 pixels, so subtracting 2 keeps the right
                ' and bottom edges inside the panel.
                g.DrawRectangle(p, 0, 0, standardColor.Width - 2, standardColor.Height - 2)
            End Using


            ' The image is drawn a fixed 291 pixels wide and as tall as the panel less 3 pixels at
            ' top and bottom.
            g.DrawImage(My.Resources.colorsHighlight, 3, 3, 291, standardColor.Height - 6)


            ' A 70 by 15 strip at y = 196 is painted with the control's back color, so the caption
            ' sits on a plain background over the image.
            Dim newRect = New Rectangle(New Point(2, 196), New Size(70, 15))

            Using fb = New SolidBrush(Me.BackColor)
                g.FillRectangle(fb, newRect)
            End Using
            ' Using disposes the brush and the Tahoma 8.25 font after each paint.
            Using fb = New SolidBrush(Me.ForeColor), fnt = New Font("Tahoma", 8.25)
                g.DrawString(My.Resources.EditorColorControlTabStandardColors, fnt, fb, 5, newRect.Top)
            End Using
        End If
    End Sub

    Private Sub RecentColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles RecentColor.Paint
        If RecentColor.Parent.Tag = 2 Then 'The tab is active
            Dim g As Graphics = e.Graphics
            Dim newBorderColor As Color
            Dim newMeColor As Color

            newBorderColor = Color.LightSteelBlue

            Using p = New Pen(newBorderColor)
                ' Here the outline stops 27 pixels short of the panel's width and height, and the
                ' image has a fixed 273 by 104 size.
                g.DrawRectangle(p, 0, 0, RecentColor.Width - 27, RecentColor.Height - 27)
            End Using

            g.DrawImage(My.Resources.colorsHighlight, 3, 3, 273, 104)

            newMeColor = Color.LightSteelBlue

            ' For this tab the caption strip is at y = 29 and is filled with LightSteelBlue rather
            ' than the back color.
            Dim newRect = New Rectangle(New Point(2, 29), New Size(70, 15))

            Using fb = New SolidBrush(newMeColor)
                g.FillRectangle(fb, newRect)
            End Using
            Using fb = New SolidBrush(Me.ForeColor), fnt = New Font("Tahoma", 8.25)
                g.DrawString(My.Resources.EditorColorControlTabRecentColors, fnt, fb, 5, newRect.Top)
            End Using
        End If

    End Sub

    Private Sub customColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles customColor.Paint
        If customColor.Parent.Tag = 3 Then 'The tab is active
            Dim g As Graphics = e.Graphics
            Dim newBorderColor As Color
            Dim newMeColor As Color

            newBorderColor = Color.LightSteelBlue

            Using p = New Pen(newBorderColor)
                g.DrawRectangle(p, 0, 0, standardColor.Width - 2, standardColor.Height - 2)
            End Using

            g.DrawImage(My.Resources.colorsHighlight, 3, 3, 273, 104)

            newMeColor = Color.LightSteelBlue

            Dim newRect = New Rectangle(New Point(2, 29), New Size(70, 15))

            Using fb = New SolidBrush(newMeColor)
                g.FillRectangle(fb, newRect)
            End Using
            Using fb = New SolidBrush(Me.ForeColor), fnt = New Font("Tahoma", 8.25)
                g.DrawString(My.Resources.EditorColorControlTabCustomColors, fnt, fb, 5, newRect.Top)
            End Using
        End If

    End Sub
End Class
End Namespace
