''' <summary>Puts controls on a shown form, and paints a control into a bitmap, under Xvfb.</summary>
Public Module FormHelpers
    Public Function Shown(ByVal ParamArray controls() As Control) As Form
        Dim owner As New Form()
        owner.Size = New Size(600, 400)
        owner.Controls.AddRange(controls)
        owner.Show()
        Application.DoEvents()
        Return owner
    End Function

    Public Function Snapshot(ByVal target As Control) As Bitmap
        Dim image As New Bitmap(target.Width, target.Height)
        target.DrawToBitmap(image, New Rectangle(Point.Empty, target.Size))
        Return image
    End Function
End Module
