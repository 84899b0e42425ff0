Imports System.Drawing.Imaging
Public Class Form2
    ''' <summary>
    ''' Set only by a left press, so MouseUp captures only after a left-button drag.
    ''' </summary>
    Dim isDrag As Boolean
    Dim theRectangle As Rectangle
    Dim startPoint As Point
    Dim myBrushnew As SolidBrush
    Dim f As Font
    Dim f1 As Font
    Dim screenx, screeny, point2x, point2y As Integer
    ''' <summary>
    ''' Current overlay opacity for the Timer2 fade; starts at 0.6.
    ''' </summary>
    Dim i As Double = 0.6

    Private Sub Form2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left Then
            isDrag = True
        End If
        Dim owner As Control = DirectCast(sender, Control)
        ' Stored in screen coordinates, matching the release point and the coordinates
        ' CopyFromScreen expects. The Timer2 fade starts on a press of any button.
        startPoint = owner.PointToScreen(New Point(e.X, e.Y))
        Timer2.Enabled = True

    End Sub
    Private Sub Form2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If isDrag Then
            isDrag = False
            Dim owner As Control = DirectCast(sender, Control)
            point2x = owner.PointToScreen(New Point(e.X, e.Y)).X
            point2y = owner.PointToScreen(New Point(e.X, e.Y)).Y
            ' Min and Max order the corners so a drag in any direction gives a positive size, e.g.
            ' start (300,200) and release (100,50) give left 100, top 50, width 200, height 150.
            theRectangle = Rectangle.FromLTRB(Math.Min(startPoint.X, point2x), Math.Min(startPoint.Y, point2y), Math.Max(startPoint.X, point2x), Math.Max(startPoint.Y, point2y))
            ' A click without movement yields zero width or height, so nothing is captured and the
            ' overlay stays open.
            If theRectangle.Width > 0 AndAlso theRectangle.Height > 0 Then
                Me.Hide()
                Dim bmp As New Bitmap(theRectangle.Width, theRectangle.Height)
                Graphics.FromImage(bmp).CopyFromScreen(theRectangle.Location, Point.Empty, theRectangle.Size)
                ' Relative path, so the file lands in the current working directory and replaces
                ' any earlier screenshot.png there.
                bmp.Save("screenshot.png", ImageFormat.Png)
                Me.Close()
            End If
        End If
    End Sub
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        screenx = Screen.PrimaryScreen.Bounds.Width
        screeny = Screen.PrimaryScreen.Bounds.Height
        f1 = New Font("Arial", 16, FontStyle.Bold)
        myBrushnew = New SolidBrush(Color.Black)
        ' Places the overlay at the screen origin, sized to the primary screen's bounds only.
        Me.Location = New Point(0, 0)
        Size = New Size(screenx, screeny)
        Timer1.Enabled = True

    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Polls the global button state, so a right press closes the overlay.
        If Control.MouseButtons = MouseButtons.Right Then
            Me.Close()

        End If
    End Sub
    Private Sub Form2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ' Text x positions are fixed offsets from half the screen width; on a 1920-pixel screen
        ' the two lines start at 660 and 790.
        e.Graphics.DrawString(txtcaptareatxt, f1, myBrushnew, (screenx / 2) - 300, 24)
        e.Graphics.DrawString(txtcaptareaabort, f1, myBrushnew, (screenx / 2) - 170, 48)
    End Sub


    ''' <summary>
    ''' Each tick applies i and then lowers it by 0.05, e.g. 0.6, 0.55 ... 0.25. The 0.201 bound
    ''' absorbs float drift, so the step that reaches 0.2 stops the fade and rearms i at 0.6.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Me.Opacity = i
        i = i - 0.05

        If i <= 0.201 Then
            Timer2.Enabled = False
            i = 0.6
        End If

    End Sub
End Class
