''' <summary>
''' Shows plugins in an owner-drawn ListBox whose rows hold a checkbox, icon, bold name, version,
''' wrapped description and, on the selected row, Options and Uninstall buttons. GetBoundingBoxes
''' lays out one row in row-local coordinates, and that same layout drives measuring, painting and
''' every mouse hit-test, so changing it changes all three. The mouse handlers share hover and press
''' state in the lasthover*, lastdown* and candrag fields: a left press on a checkbox or button is
''' recorded, and the release acts only if it lands on the same kind of element. Pressing anywhere
''' else on a row lets a drag start, and dropping reorders the list. ItemChanged is raised after a
''' check toggle, an Options call or a reorder, and checked state lives in the public CheckedItems
''' list, not in the ListBox selection.
''' </summary>
Public Class clbPlugins
    Inherits ListBox

    ''' <summary>
    ''' These values double as indices into the array GetBoundingBoxes returns; None (-1) only marks
    ''' "no element" in the hover and press fields.
    ''' </summary>
    Private Enum UIElements
        None = -1
        ListViewItem = 0
        Checkbox = 1
        Icon = 2
        Name = 3
        Version = 4
        Description = 5
        Options = 6
        Uninstall = 7
    End Enum

#Region "Drawing/Theme Stuff"

    ''' <summary>
    ''' With visual styles turned off by the user this uses CheckBoxRenderer's glyph size; otherwise
    ''' it maps the state to the matching theme element and asks a VisualStyleRenderer for its draw
    ''' size, so layout and drawing agree on the glyph size.
    ''' </summary>
    Private Function GetCheckBoxSize(ByVal g As Graphics, ByVal cbs As VisualStyles.CheckBoxState) As Size
        'code from ms because their code couldn't handle having
        'renderer disabled by user, and nothing from the internet
        'seemed to work either (or didn't even compile).  this seems
        'to work for now.

        If Not VisualStyles.VisualStyleInformation.IsEnabledByUser Then
            Return CheckBoxRenderer.GetGlyphSize(g, cbs)
        End If

        Dim visualElement As VisualStyles.VisualStyleElement = Nothing

        Select Case cbs
            Case VisualStyles.CheckBoxState.CheckedHot
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.CheckedHot
            Case VisualStyles.CheckBoxState.CheckedNormal
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.CheckedNormal
            Case VisualStyles.CheckBoxState.CheckedPressed
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.CheckedPressed
            Case VisualStyles.CheckBoxState.UncheckedHot
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.UncheckedHot
            Case VisualStyles.CheckBoxState.UncheckedNormal
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.UncheckedNormal
            Case VisualStyles.CheckBoxState.UncheckedPressed
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.UncheckedPressed
        End Select

        Dim visualRenderer As New VisualStyles.VisualStyleRenderer(visualElement)
        Return visualRenderer.GetPartSize(g, VisualStyles.ThemeSizeType.Draw)

    End Function

    ''' <summary>
    ''' Lays out one row with its origin at the row's top-left, so callers must subtract the row's
    ''' location from mouse points before testing. The row height is not fixed: it follows from the
    ''' wrapped description height, which depends on ClientSize.Width.
    ''' </summary>
    Private Function GetBoundingBoxes(ByVal g As Graphics, _
        ByVal index As Integer) As RectangleF()

        Dim x As Integer = 0
        Dim y As Integer = 0

        Dim fnt As Font

        ' icon area
        Dim icon As Rectangle

        ' name area
        Dim title As RectangleF

        ' version area
        Dim version As RectangleF

        ' description area
        Dim description As RectangleF

        ' checkbox area
        Dim checkbox As Rectangle

        ' whole item area, corresponds to Bounds when
        ' drawing
        Dim item As Rectangle

        ' options button area
        Dim options As Rectangle

        ' uninstall button area
        Dim uninstall As Rectangle

        Dim plugin As Plugins.IPlugin

        Dim sf As StringFormat

        ' The height of 10 is a placeholder; the real height is set once the buttons are placed.
        item = New Rectangle(x, y, ClientSize.Width, 10)

        checkbox = New Rectangle(5, 0, 0, 0)

        ' Each list item is used as an IPlugin. Checked state comes from CheckedItems, and the
        ' checked and unchecked glyphs are measured separately.
        plugin = Items.Item(index)
        If CheckedItems.Contains(plugin) Then
            checkbox.Size = GetCheckBoxSize(g, VisualStyles.CheckBoxState.CheckedNormal)
        Else
            checkbox.Size = GetCheckBoxSize(g, VisualStyles.CheckBoxState.UncheckedNormal)
        End If

        icon = New Rectangle(checkbox.Right + 6, 5, 32, 32)

        ' The name is measured in bold, as OnDrawItem draws it. NoWrap with an Int32.MaxValue
        ' width gives its single-line extent.
        fnt = New Font(Font, FontStyle.Bold)

        sf = New StringFormat(StringFormatFlags.NoWrap)
        title = New RectangleF(New Point(icon.Right + 6, 5), g.MeasureString(plugin.Name, fnt, Int32.MaxValue, sf))

        fnt.Dispose()

        ' The description runs from the name's left edge to 5px short of the row's right edge.
        ' Example: with a 13px glyph the icon starts at 24 and the name at 62, so a 300px-wide
        ' list gives a width of 300 + 1 - 62 - 5 = 234. The height is filled in below.
        description = New RectangleF(title.Left, title.Bottom + 1, item.Right + 1 - title.Left - 5, 0)

        ' Version stays an empty rectangle when there is no room beside the name, and OnDrawItem
        ' then skips it. Example: description width 234 and name width 230 give 234 - 230 - 10 =
        ' -6, so the version is dropped. Its own measured width is not checked against the space.
        version = Nothing
        If description.Width - title.Width - 10 > 0 Then
            version = New RectangleF(New Point(title.Right + 11, title.Top), g.MeasureString(plugin.Version.ToString(), Font, Int32.MaxValue, sf))
        End If

        sf.Dispose()

        ' The description's wrapped height at that width is what makes rows grow taller on narrow
        ' lists or long descriptions.
        Dim drawsize As SizeF = g.MeasureString(plugin.Description, Font, CInt(description.Width))
        description.Height = drawsize.Height

        ' bottom corresponds to bottom of icon but extra padding
        uninstall = New Rectangle(item.Right - 79, description.Bottom + 6, 75, 23)
        options = uninstall
        options.X -= 80

        ' fix padding on full item
        item.Height = options.Bottom + 6 - item.Top

        ' vertically center checkbox
        checkbox.Y = (item.Height - checkbox.Height) / 2

        ' The upper bound of Uninstall (7) gives slots 0 to 7, one for each UIElements value
        ' except None.
        Dim boundingBoxes(UIElements.Uninstall) As RectangleF
        boundingBoxes(UIElements.ListViewItem) = item
        boundingBoxes(UIElements.Checkbox) = checkbox
        boundingBoxes(UIElements.Icon) = icon
        boundingBoxes(UIElements.Name) = title
        boundingBoxes(UIElements.Version) = version
        boundingBoxes(UIElements.Description) = description
        boundingBoxes(UIElements.Options) = options
        boundingBoxes(UIElements.Uninstall) = uninstall

        Return boundingBoxes

    End Function

    ''' <summary>
    ''' An index of -1 or one past the end gets a height of 0. Other rows take the layout height,
    ''' which reflects the width and checked state at the time of measuring.
    ''' </summary>
    Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        If (e.Index = -1) OrElse (e.Index > Items.Count - 1) Then
            e.ItemHeight = 0
            Return
        End If
        Dim bb As RectangleF() = GetBoundingBoxes(e.Graphics, e.Index)
        e.ItemHeight = bb(UIElements.ListViewItem).Height
    End Sub

    'copied from ms because their code can't handle renderer disabled by user
    Private Sub DrawButton(ByVal g As Graphics, _
        ByVal r As Rectangle, _
        ByVal pbs As VisualStyles.PushButtonState)

        ' Only Hot, Normal and Pressed are mapped, and these are the only states OnDrawItem
        ' passes.
        If Not VisualStyles.VisualStyleInformation.IsEnabledByUser Then
            ButtonRenderer.DrawButton(g, r, False, pbs)
            Return
        End If

        Dim visualElement As VisualStyles.VisualStyleElement = Nothing

        Select Case pbs
            Case VisualStyles.PushButtonState.Hot
                visualElement = VisualStyles.VisualStyleElement.Button.PushButton.Hot
            Case VisualStyles.PushButtonState.Normal
                visualElement = VisualStyles.VisualStyleElement.Button.PushButton.Normal
            Case VisualStyles.PushButtonState.Pressed
                visualElement = VisualStyles.VisualStyleElement.Button.PushButton.Pressed
        End Select

        Dim visualRenderer As New VisualStyles.VisualStyleRenderer(visualElement)
        Dim saveClip As Region

        ' The clip is narrowed to the part's background region when the theme part is partially
        ' transparent, then restored so the rest of the row still draws.
        saveClip = g.Clip
        If (visualRenderer.IsBackgroundPartiallyTransparent()) Then
            g.Clip = visualRenderer.GetBackgroundRegion(g, r)
        End If
        visualRenderer.DrawBackground(g, r)
        g.Clip = saveClip

    End Sub

    'copied from ms because their code can't handle renderer disabled by user
    Private Sub DrawCheckBox(ByVal g As Graphics, _
        ByVal p As Point, _
        ByVal cbs As VisualStyles.CheckBoxState)

        ' With visual styles off this falls back to CheckBoxRenderer. Otherwise the glyph is drawn
        ' at p, using the size from GetCheckBoxSize so it matches the layout.
        If Not VisualStyles.VisualStyleInformation.IsEnabledByUser Then
            CheckBoxRenderer.DrawCheckBox(g, p, cbs)
            Return
        End If

        Dim visualElement As VisualStyles.VisualStyleElement = Nothing

        Select Case cbs
            Case VisualStyles.CheckBoxState.CheckedHot
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.CheckedHot
            Case VisualStyles.CheckBoxState.CheckedNormal
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.CheckedNormal
            Case VisualStyles.CheckBoxState.CheckedPressed
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.CheckedPressed
            Case VisualStyles.CheckBoxState.UncheckedHot
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.UncheckedHot
            Case VisualStyles.CheckBoxState.UncheckedNormal
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.UncheckedNormal
            Case VisualStyles.CheckBoxState.UncheckedPressed
                visualElement = VisualStyles.VisualStyleElement.Button.CheckBox.UncheckedPressed
        End Select

        Dim visualRenderer As New VisualStyles.VisualStyleRenderer(visualElement)

        Dim saveClip As Region
        Dim r As Rectangle

        saveClip = g.Clip

        r = New Rectangle(p, GetCheckBoxSize(g, cbs))

        If visualRenderer.IsBackgroundPartiallyTransparent() Then
            g.Clip = visualRenderer.GetBackgroundRegion(g, r)
        End If

        visualRenderer.DrawBackground(g, r)
        g.Clip = saveClip

    End Sub

#End Region

#Region "Do the painting"

    ''' <summary>
    ''' Each row is painted into a 32bpp offscreen bitmap of the row's size and copied to e.Bounds
    ''' at the end. Because of this, the row-local boxes from GetBoundingBoxes can be used without
    ''' offsets.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim i As Integer, j As Integer

        ' An index of -1 gets only the background.
        If e.Index = -1 Then
            e.DrawBackground()
            Return
        End If

        Dim img As Bitmap
        Dim g As Graphics
        Dim icon As Image
        Dim fnt As Font
        Dim brush As Brush
        Dim cbs As VisualStyles.CheckBoxState
        Dim sf As StringFormat
        Dim bb As RectangleF()
        Dim plugin As Plugins.IPlugin
        Dim pbs As VisualStyles.PushButtonState
        Dim scale As Integer
        Dim coords As Point

        ' An index past the end draws nothing, except that an empty list shows the centered "No
        ' plugins found." text across the whole client area.
        If e.Index >= Items.Count Then
            If Items.Count = 0 Then
                sf = New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                e.Graphics.DrawString("No plugins found.", e.Font, SystemBrushes.GrayText, ClientRectangle, sf)
                sf.Dispose()
            End If
            Return
        End If

        img = New Bitmap(e.Bounds.Width, e.Bounds.Height, Imaging.PixelFormat.Format32bppArgb)
        g = Graphics.FromImage(img)

        ' DrawItemState is a flag set, so And tests the Selected bit.
        If (e.State And DrawItemState.Selected) Then
            g.Clear(SystemColors.Highlight)
        Else
            g.Clear(BackColor)
        End If

        plugin = Items.Item(e.Index)

        bb = GetBoundingBoxes(g, e.Index)

        ' The mouse position is converted to row-local coordinates so it can be compared with the
        ' boxes when deciding the hot states.
        coords = PointToClient(MousePosition)
        coords -= e.Bounds.Location

#Region "checkbox"

        ' The state is Pressed when this row's checkbox holds the current press. It is Hot only
        ' when no press is in progress, the pointer is over the box and candrag is True. Otherwise
        ' it is Normal. The two buttons below follow the same rule.
        If CheckedItems.Contains(plugin) Then
            If (lastdownindex = e.Index) AndAlso (lastdownui = UIElements.Checkbox) Then
                cbs = VisualStyles.CheckBoxState.CheckedPressed
            ElseIf (lastdownindex = -1) AndAlso _
                (lastdownui = UIElements.None) AndAlso _
                bb(UIElements.Checkbox).Contains(coords) AndAlso _
                candrag Then
                cbs = VisualStyles.CheckBoxState.CheckedHot
            Else
                cbs = VisualStyles.CheckBoxState.CheckedNormal
            End If
        Else
            If (lastdownindex = e.Index) AndAlso (lastdownui = UIElements.Checkbox) Then
                cbs = VisualStyles.CheckBoxState.UncheckedPressed
            ElseIf (lastdownindex = -1) AndAlso _
                (lastdownui = UIElements.None) AndAlso _
                bb(UIElements.Checkbox).Contains(coords) AndAlso _
                candrag Then
                cbs = VisualStyles.CheckBoxState.UncheckedHot
            Else
                cbs = VisualStyles.CheckBoxState.UncheckedNormal
            End If
        End If

        DrawCheckBox(g, New Point(bb(UIElements.Checkbox).X, _
            bb(UIElements.Checkbox).Y), cbs)

#End Region

#Region "icon"

        ' The icon comes from the plugin's Icon first, then the icon associated with the plugin
        ' assembly's file, then the built-in resource. own keeps the plugin's image so it is never
        ' disposed here.
        icon = plugin.Icon
        ' Images made here, unlike the plugin's own, are disposed once drawn.
        Dim own As Image = icon
        If icon Is Nothing Then
            Dim dllFile As New Uri(plugin.GetType().Assembly.CodeBase)
            Using assoc As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(dllFile.LocalPath)
                icon = assoc.ToBitmap()
            End Using
        End If
        If icon Is Nothing Then
            icon = My.Resources.plugin
        End If

        ' The scale is a whole-number factor. A 16x16 icon gives floor(min(2, 2)) = 2 and is
        ' enlarged through Program.ScaleBitmap. A 20x12 icon gives floor(1.6) = 1, and anything
        ' over 32px gives 0, so neither is scaled.
        scale = Math.Floor(Math.Min(32 / icon.Width, 32 / icon.Height))
        If scale > 1 Then
            Dim small As Image = icon
            icon = Program.ScaleBitmap(small, scale)
            ' An intermediate image created here, such as the extracted icon, is released once its
            ' scaled copy exists.
            If small IsNot own Then small.Dispose()
        End If

        'center icon
        i = (32 - icon.Width) / 2
        ' The icon is centered in its 32x32 box. Example: a 20x12 icon gets offsets of 6 and 10.
        ' An icon larger than the box gets negative offsets.
        j = (32 - icon.Height) / 2

        g.DrawImage(icon, i + bb(UIElements.Icon).X, j + bb(UIElements.Icon).Y)
        If icon IsNot own Then icon.Dispose()

#End Region

#Region "Text"

        ' Text is drawn in the full foreground color for checked or selected rows and in gray
        ' otherwise, so unchecked plugins look dimmed.
        If CheckedItems.Contains(plugin) OrElse _
            (e.State And DrawItemState.Selected) Then
            brush = New SolidBrush(e.ForeColor)
        Else
            brush = New SolidBrush(SystemColors.GrayText)
        End If

        ' name
        fnt = New Font(e.Font, FontStyle.Bold)
        sf = New StringFormat(StringFormatFlags.NoWrap)
        g.DrawString(plugin.Name, fnt, brush, bb(UIElements.Name), sf)
        fnt.Dispose()

        ' version
        If bb(UIElements.Version) <> Nothing Then
            g.DrawString(plugin.Version.ToString(), e.Font, brush, bb(UIElements.Version), sf)
        End If
        sf.Dispose()


        ' description
        g.DrawString(plugin.Description, e.Font, brush, bb(UIElements.Description))
        brush.Dispose()

#End Region

#Region "buttons"

        ' The buttons appear only on selected rows. The mouse handlers also require the row to be
        ' in SelectedIndices before they hit-test the buttons, which keeps the drawing and the
        ' clicks in step.
        If (e.State And DrawItemState.Selected) Then


            ' options
            brush = New SolidBrush(SystemColors.ControlText)
            sf = New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            ' Options is drawn only when the plugin reports it has options. Hit-testing does not
            ' check this, but OnMouseUp checks HasOptions again before acting.
            If plugin.HasOptions Then

                If (lastdownindex = e.Index) AndAlso (lastdownui = UIElements.Options) Then
                    pbs = VisualStyles.PushButtonState.Pressed
                ElseIf (lastdownindex = -1) AndAlso _
                    (lastdownui = UIElements.None) AndAlso _
                    bb(UIElements.Options).Contains(coords) AndAlso _
                    candrag Then
                    pbs = VisualStyles.PushButtonState.Hot
                Else
                    pbs = VisualStyles.PushButtonState.Normal
                End If
                DrawButton(g, _
                    New Rectangle(New Point(bb(UIElements.Options).X, bb(UIElements.Options).Y), bb(UIElements.Options).Size.ToSize), _
                    pbs)

                g.DrawString("Options", e.Font, brush, bb(UIElements.Options), sf)

            End If

            ' uninstall
            If (lastdownindex = e.Index) AndAlso (lastdownui = UIElements.Uninstall) Then
                pbs = VisualStyles.PushButtonState.Pressed
            ElseIf (lastdownindex = -1) AndAlso _
                (lastdownui = UIElements.None) AndAlso _
                bb(UIElements.Uninstall).Contains(coords) AndAlso _
                candrag Then
                pbs = VisualStyles.PushButtonState.Hot
            Else
                pbs = VisualStyles.PushButtonState.Normal
            End If
            DrawButton(g, _
                New Rectangle(New Point(bb(UIElements.Uninstall).X, bb(UIElements.Uninstall).Y), bb(UIElements.Uninstall).Size.ToSize), _
                pbs)

            g.DrawString("Uninstall", e.Font, brush, bb(UIElements.Uninstall), sf)

            sf.Dispose()
            brush.Dispose()


        End If

#End Region

        ' The bitmap and its Graphics are disposed after the copy. The focus rectangle is drawn
        ' directly on e.Graphics, over the copied image.
        e.Graphics.DrawImageUnscaled(img, e.Bounds.Location)
        g.Dispose()
        img.Dispose()

        e.DrawFocusRectangle()

    End Sub

#End Region

#Region "mouse tracking"

    ''' <summary>
    ''' This holds the row and element last found under the pointer, or -1/None. It lets only rows
    ''' whose hover look changed be repainted.
    ''' </summary>
    Private lasthoverindex As Integer = -1
    Private lasthoverui As UIElements = UIElements.None
    ''' <summary>
    ''' This holds the row and element where a left press began on a checkbox or button. It is
    ''' -1/None when no press is in progress, and OnDrawItem reads it to draw pressed states.
    ''' </summary>
    Private lastdownindex As Integer = -1
    Private lastdownui As UIElements = UIElements.None
    ''' <summary>
    ''' This is False while a press on a checkbox or button is active, which blocks dragging and hot
    ''' highlights. Only a later left press elsewhere sets it back to True.
    ''' </summary>
    Private candrag As Boolean = True

    ''' <summary>
    ''' This hit-tests the pointer against the row layout and invalidates the old and new hovered
    ''' rows when the hovered element changes. Plain parts of a row count as "nothing" (index -1).
    ''' </summary>
    Private Sub CheckForRepaintNeeded()
        ' uh-oh.  mousemove updates are not guaranteed.  we can either
        ' span a timer to check every X ms (not a good idea) or we can
        ' just track and check during events (not guaranteed accuracy).
        ' just do this for now and try to keep accuracy.

        Dim coords As Point = PointToClient(MousePosition)

        'need this in case of drag-drop
        Dim index As Integer = IndexFromPoint(coords)
        ' An index past the last item is treated as no row.
        If index >= Items.Count Then
            index = -1
        End If

        Dim ui As UIElements = UIElements.None
        Dim rect As Rectangle = Nothing

        If index > -1 Then

            ' Moving onto another row abandons a pressed button, but a checkbox press is kept
            ' until the release.
            If (lastdownindex > -1) AndAlso _
                (lastdownindex <> index) AndAlso _
                (lastdownui <> UIElements.Checkbox) Then
                lastdownindex = -1
                lastdownui = UIElements.None
            End If

            rect = GetItemRectangle(index)

            coords -= rect.Location

            ' The layout needs a Graphics for text measuring, so a temporary one is created and
            ' disposed at once. The same pattern is used in OnMouseDown and OnMouseUp.
            Dim g As Graphics = Me.CreateGraphics()
            Dim bb As RectangleF() = GetBoundingBoxes(g, index)
            g.Dispose()


            ' The checkbox is tested first. The buttons only count on selected rows, where they
            ' are drawn.
            If bb(UIElements.Checkbox).Contains(coords) Then

                ' on the checkbox

                ui = UIElements.Checkbox

            ElseIf SelectedIndices.Contains(index) AndAlso _
                bb(UIElements.Options).Contains(coords) Then

                ' on the options button

                ui = UIElements.Options

            ElseIf SelectedIndices.Contains(index) AndAlso _
                bb(UIElements.Uninstall).Contains(coords) Then

                ' on the uninstall button

                ui = UIElements.Uninstall

            Else

                ' in the item but not on anything we care about
                index = -1

            End If

        End If

        ' The previous row is bounds-checked because items can be removed (by Uninstall) after it
        ' was recorded.
        If (lasthoverindex <> index) OrElse (lasthoverui <> ui) Then
            If (lasthoverindex > -1) AndAlso (lasthoverindex < Items.Count) Then
                Invalidate(GetItemRectangle(lasthoverindex))
            End If
            If index > -1 Then
                Invalidate(rect)
            End If
            lasthoverindex = index
            lasthoverui = ui
        End If

    End Sub

    ''' <summary>
    ''' After the hover check, a drag starts only when candrag is set, the left button is held and
    ''' the pointer is over a real row. The payload is the IPlugin itself, which OnDragDrop looks
    ''' for.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        CheckForRepaintNeeded()

        If Not candrag Then
            Return
        End If

        If (e.Button And System.Windows.Forms.MouseButtons.Left) = 0 Then
            Return
        End If

        Dim i As Integer = IndexFromPoint(e.Location)
        If i < 0 Then
            Return
        End If

        If i >= Items.Count Then
            Return
        End If

        'start drag
        DoDragDrop(Items.Item(i), DragDropEffects.Move)

    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        CheckForRepaintNeeded()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        CheckForRepaintNeeded()
    End Sub

    ''' <summary>
    ''' This is raised after a check toggle, an Options call or a drag reorder, but not after an
    ''' uninstall.
    ''' </summary>
    Event ItemChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' A left press on a checkbox or visible button records the press, repaints the row as pressed
    ''' and blocks dragging. A press anywhere else re-enables dragging and leaves the press fields
    ''' as they are.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseDown(e)

        If (e.Button And Windows.Forms.MouseButtons.Left) = 0 Then
            Return
        End If

        Dim index As Integer = IndexFromPoint(e.Location)
        If index >= Items.Count Then
            index = -1
        End If

        Dim rect As Rectangle = Nothing

        If index > -1 Then

            rect = GetItemRectangle(index)

            Dim coords As Point = e.Location
            coords -= rect.Location

            Dim g As Graphics = Me.CreateGraphics()
            Dim bb As RectangleF() = GetBoundingBoxes(g, index)
            g.Dispose()

            If bb(UIElements.Checkbox).Contains(coords) Then

                ' on the checkbox
                lastdownui = UIElements.Checkbox

            ElseIf SelectedIndices.Contains(index) AndAlso _
                bb(UIElements.Options).Contains(coords) Then

                ' on the options button
                lastdownui = UIElements.Options

            ElseIf SelectedIndices.Contains(index) AndAlso _
                bb(UIElements.Uninstall).Contains(coords) Then

                ' on the uninstall button
                lastdownui = UIElements.Uninstall

            Else

                candrag = True
                Return

            End If

            lastdownindex = index
            Invalidate(rect)
            candrag = False

        Else
            candrag = True
        End If


    End Sub

    ''' <summary>
    ''' This acts only on a left release with a press recorded. The action applies to the row under
    ''' the release point, which for a checkbox press (kept across rows by CheckForRepaintNeeded)
    ''' can differ from the pressed row.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseUp(e)

        If (e.Button And Windows.Forms.MouseButtons.Left) = 0 Then
            Return
        End If

        ' active effects
        If lastdownindex > -1 Then

            Dim pressedIndex As Integer = lastdownindex
            Dim index As Integer = IndexFromPoint(e.Location)
            Dim g As Graphics
            Dim bb As RectangleF()
            Dim coords As Point
            Dim ui As UIElements

            ' A release outside any row cancels the press and repaints the pressed row back to
            ' normal.
            If (index < 0) OrElse (index >= Items.Count) Then
                lastdownindex = -1
                lastdownui = UIElements.None
                Invalidate(GetItemRectangle(pressedIndex))
                Return
            End If

            g = Me.CreateGraphics()
            bb = GetBoundingBoxes(g, index)
            g.Dispose()

            ' The press state is cleared before acting, so the invalidated rows repaint without
            ' the pressed look. Both the pressed row and the release row are repainted.
            ui = lastdownui
            lastdownindex = -1
            lastdownui = UIElements.None

            Invalidate(GetItemRectangle(pressedIndex))

            Dim rect As Rectangle = GetItemRectangle(index)
            If (index <> pressedIndex) Then
                Invalidate(rect)
            End If

            coords = e.Location
            coords -= rect.Location

            ' The release point, in row-local coordinates, must fall inside the box of the same
            ' element kind that was pressed.
            If bb(ui).Contains(coords) Then

                Dim p As Plugins.IPlugin = Items.Item(index)

                Select Case ui
                    Case UIElements.Checkbox

                        ' The toggle happens by membership in CheckedItems, and the row repaint
                        ' was already requested above.
                        If CheckedItems.Contains(p) Then
                            CheckedItems.Remove(p)
                        Else
                            CheckedItems.Add(p)
                        End If

                        RaiseEvent ItemChanged(Me, New EventArgs)

                    Case UIElements.Options

                        If p.HasOptions Then
                            p.ShowOptions()
                            RaiseEvent ItemChanged(Me, New EventArgs)
                        End If

                    Case UIElements.Uninstall

                        ' The prompt names the plugin's assembly file, and DefaultButton2 makes No
                        ' the default answer. Every plugin that Program.MyPlugins.Uninstall
                        ' returns is then removed from the list.
                        Dim dllFile As New Uri(p.GetType.Assembly.CodeBase)
                        Dim dllLoc As New IO.FileInfo(dllFile.LocalPath)

                        If MsgBox("Are you sure you want to remove " & dllLoc.Name & " and all the plugins it provides?", _
                                  MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, _
                                  "EasyScreenshot.NET") = MsgBoxResult.Yes Then
                            For Each p2 As Plugins.IPlugin In Program.MyPlugins.Uninstall(dllLoc)
                                Items.Remove(p2)
                            Next
                        End If

                End Select

            End If

        End If

    End Sub

#End Region

#Region "drag and drop"

    ''' <summary>
    ''' Move is allowed only when some format in the data, read without conversion, yields an
    ''' IPlugin object. Anything else gets None.
    ''' </summary>
    Private Sub CheckDrag(ByVal e As System.Windows.Forms.DragEventArgs)
        For Each fmt As String In e.Data.GetFormats(False)
            Dim data As Object = e.Data.GetData(fmt, False)
            If TypeOf data Is Plugins.IPlugin Then
                e.Effect = DragDropEffects.Move
                Exit Sub
            End If
        Next
        e.Effect = DragDropEffects.None
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        CheckDrag(drgevent)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(drgevent)
        CheckDrag(drgevent)
    End Sub

    ''' <summary>
    ''' The drop point comes in screen coordinates and is converted before the row lookup. A drop
    ''' below the last row or outside any row targets the last position.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal drgevent As System.Windows.Forms.DragEventArgs)

        MyBase.OnDragDrop(drgevent)

        Dim p As Plugins.IPlugin = Nothing
        For Each fmt As String In drgevent.Data.GetFormats(False)
            Dim data As Object = drgevent.Data.GetData(fmt, False)
            If TypeOf data Is Plugins.IPlugin Then
                p = data
                Exit For
            End If
        Next

        If p Is Nothing Then
            Return
        End If

        Dim targetIndex As Integer = IndexFromPoint(PointToClient(New Point(drgevent.X, drgevent.Y)))
        If (targetIndex = -1) OrElse (targetIndex >= Items.Count) Then
            targetIndex = Items.Count - 1
        End If

        Dim sourceIndex As Integer = Items.IndexOf(p)

        If targetIndex = sourceIndex Then
            Return
        End If

        ' This is a remove-then-insert, so moving down lands after the target and moving up lands
        ' before it. For A B C D E, moving B to index 3 gives A C D B E, and moving D to index 1
        ' gives A D B C E. The dropped plugin becomes selected, which shows its buttons.
        BeginUpdate()
        Items.RemoveAt(sourceIndex)
        Items.Insert(targetIndex, p)
        SelectedItem = p
        EndUpdate()

        RaiseEvent ItemChanged(Me, New EventArgs)

    End Sub

#End Region

    ''' <summary>
    ''' These are the checked plugins, matched by Contains on the plugin objects. Membership drives
    ''' the checkbox glyph and the text color, but changes made from outside do not trigger a
    ''' repaint by themselves.
    ''' </summary>
    Public CheckedItems As New List(Of Plugins.IPlugin)

End Class
