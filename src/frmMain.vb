''' <summary>
''' Menu handlers that mostly record the user's choices in shared flags and paths (sphere mapping,
''' texture save target, texture import, model path, render mode) instead of doing the work
''' themselves. Rendering starts once, when the form is first shown, by passing the picture box to
''' Render. Only the controls toggle goes to persisted application settings.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The label starts at "Solid", which agrees with the wireframe toggle treating any
        ' RenderMode other than "Wireframe" as solid.
        lblrendertype.Text = "Render mode: Solid"
    End Sub
    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Shown fires after the form is first displayed, so Render runs once the picture box is on
        ' screen rather than during Load.
        Render(pb)
    End Sub

    Private Sub SphereMappingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SphereMappingToolStripMenuItem.Click
        ' Copies the menu item's current check state into the SphereMapping flag.
        If SphereMappingToolStripMenuItem.Checked = True Then
            SphereMapping = True
        Else
            SphereMapping = False
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        Dim savetex As New SaveFileDialog
        savetex.Filter = "Bitmap Images (*.bmp)|*.bmp |JPEG Images (*.jpg)|*.jpg |PNG Images (*.png)|*.png |TIFF Images (*.tif)|*.tif |Microsoft DDS Texture (*.dds)|*.dds"
        ' With AddExtension, a file name typed without an extension gets the selected filter's
        ' extension.
        savetex.AddExtension = True
        If savetex.ShowDialog() = DialogResult.Cancel Then Exit Sub
        ' Nothing is written here; the flag and path are left for other code to act on. Cancelling
        ' leaves any earlier save request in place.
        SaveTexture = True
        SaveTexLoc = savetex.FileName
    End Sub

    Private Sub EnableControlsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableControlsToolStripMenuItem.Click
        If EnableControlsToolStripMenuItem.Checked = True Then
            ' Unlike the other toggles, this choice goes to My.Settings rather than a field.
            My.Settings.EnableControls = True
        Else
            My.Settings.EnableControls = False
        End If
    End Sub

    Private Sub DDSToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDSToolStripMenuItem.Click
        Dim import As New OpenFileDialog
        import.Filter = "DDS Textures (*.dds)|*.dds"
        ' Cancelling clears TextureLoaded but leaves NewTexture holding the previous path, so the
        ' flag alone decides whether a texture counts as loaded; the other texture importers
        ' follow the same pattern.
        If import.ShowDialog = DialogResult.Cancel Then TextureLoaded = False : Exit Sub
        TextureLoaded = True
        NewTexture = import.FileName
    End Sub

    Private Sub BMPToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BMPToolStripMenuItem.Click
        Dim import As New OpenFileDialog
        import.Filter = "Bitmap Images (*.bmp)|*.bmp"
        If import.ShowDialog = DialogResult.Cancel Then TextureLoaded = False : Exit Sub
        TextureLoaded = True
        NewTexture = import.FileName
    End Sub

    Private Sub JPGToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles JPGToolStripMenuItem.Click
        Dim import As New OpenFileDialog
        import.Filter = "JPEG Images (*.jpg,*.jpeg)|*.jpg;*.jpeg"
        If import.ShowDialog = DialogResult.Cancel Then TextureLoaded = False : Exit Sub
        TextureLoaded = True
        NewTexture = import.FileName
    End Sub

    Private Sub TIFToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TIFToolStripMenuItem.Click
        Dim import As New OpenFileDialog
        import.Filter = "TIFF Image Files (*.tif,*.tiff)|*.tif;*.tiff"
        If import.ShowDialog = DialogResult.Cancel Then TextureLoaded = False : Exit Sub
        TextureLoaded = True
        NewTexture = import.FileName
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        End
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub LoadModelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadModelToolStripMenuItem.Click
        Dim import As New OpenFileDialog
        import.Filter = "3ds Model Files (*.3ds)|*.3ds"
        ' As with textures, Cancel clears LoadModel but leaves ModelPath unchanged.
        If import.ShowDialog() = DialogResult.Cancel Then LoadModel = False : Exit Sub
        ModelPath = import.FileName
        LoadModel = True
    End Sub

    Private Sub WireframeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WireframeToolStripMenuItem.Click
        ' The click swaps between the two modes and keeps the label in step. If RenderMode starts
        ' with any other value, the first click selects Wireframe.
        If RenderMode = "Wireframe" Then
            RenderMode = "Solid"
            lblrendertype.Text = "Render mode: Solid"
        Else
            RenderMode = "Wireframe"
            lblrendertype.Text = "Render mode: Wireframe"
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' Shows the About form without blocking this form.
        frmAbout.Show()
    End Sub
End Class
