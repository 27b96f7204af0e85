' Drives the toolbar zoom buttons for three map controls, the resizing of the second splitter, and
' a double-click reset of the distance measurement. The string princ decides which map each button
' group acts on. Buttons 4, 7 and 10 act on AxMap1, AxMap3 or AxMap2 for "form", "geo" and "acp".
' Buttons 12 to 15 act on AxMap2, AxMap2 or AxMap1, and buttons 16 to 19 act on AxMap3, AxMap1 or
' AxMap3. Every zoom clears that map's histo, memoindex and maxindex state, so the next "previous"
' press (15 or 19) starts a fresh table in memotab1, memotab2 or memotab3. majcroix follows most
' changes to AxMap2 and AxMap3 and none to AxMap1.
Imports System.Resources
Imports MapWinGIS

Partial Public Class Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snaps the splitter to roughly half the form height. For example, Height 800 gives 800 / 2 -
    ''' 55 = 345. For Height 801, CInt rounds 345.5 to even, giving 346.
    ''' </summary>
    Private Sub SplitContainer2_DoubleClick(sender As Object, e As EventArgs) Handles SplitContainer2.DoubleClick
        ' WinForms raises a MouseUp after DoubleClick, so this flag stops SplitContainer2_MouseUp
        ' from moving the splitter straight back to the pointer position.
        dblclicksplit2 = True
        SplitContainer2.SplitterDistance = CInt(Me.Height / 2 - 55)
        SplitContainer2.Refresh()
        ' croixpremEMEG runs after Refresh, so it sees the new panel sizes.
        croixpremEMEG()
    End Sub

    ''' <summary>
    ''' Leaving the container is the only place shown that clears the double-click flag. Until then,
    ''' MouseUp leaves the splitter where it is.
    ''' </summary>
    Private Sub SplitContainer2_MouseLeave(sender As Object, e As EventArgs) Handles SplitContainer2.MouseLeave
        dblclicksplit2 = False
    End Sub

    ''' <summary>
    ''' Every release over the splitter re-enables the zoom, previous and text-box controls of all
    ''' three map toolbars, whatever mode princ holds.
    ''' </summary>
    Private Sub SplitContainer2_MouseUp(sender As Object, e As MouseEventArgs) Handles SplitContainer2.MouseUp
        ToolStripButton5.Enabled = True
        ToolStripButton6.Enabled = True
        ToolStripButton8.Enabled = True
        ToolStripButton9.Enabled = True
        ToolStripButton3.Enabled = True


        ToolStripButton16.Enabled = True
        ToolStripButton17.Enabled = True
        ToolStripButton18.Enabled = True
        ToolStripButton19.Enabled = True

        ToolStripButton12.Enabled = True
        ToolStripButton13.Enabled = True
        ToolStripButton14.Enabled = True
        ToolStripButton15.Enabled = True

        ToolStripButton34.Enabled = True
        ToolStripButton35.Enabled = True
        ToolStripButton36.Enabled = True
        ToolStripButton37.Enabled = True
        ToolStripTextBox6.Enabled = True

        ToolStripButton30.Enabled = True
        ToolStripButton31.Enabled = True
        ToolStripButton32.Enabled = True
        ToolStripButton33.Enabled = True
        ToolStripTextBox5.Enabled = True

        ToolStripButton46.Enabled = True
        ToolStripButton41.Enabled = True


        ' Buttons 8 and 5 get the same grey image on every release, regardless of their previous
        ' image.
        ToolStripButton8.Image = My.Resources.applicationgris
        ToolStripButton5.Image = My.Resources.applicationgris

        ' Skipped after a double-click, so the half-height position set by the DoubleClick handler
        ' is kept.
        If Not dblclicksplit2 Then
            ' e.Y is the release point inside the container, clamped so Panel1 never drops below
            ' its minimum. For example, releasing at Y = 10 with Panel1MinSize 25 gives a distance
            ' of 25.
            SplitContainer2.SplitterDistance = Math.Max(SplitContainer2.Panel1MinSize, e.Y)
            SplitContainer2.Refresh()
            croixpremEMEG()
        End If
    End Sub

 
    ''' <summary>
    ''' Zooms the map shown first for the current mode: AxMap1 for "form", AxMap3 for "geo", AxMap2
    ''' for "acp". Any other princ value does nothing.
    ''' </summary>
    Private Sub ToolStripButton4_Click_2(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        If princ = "form" Then
            AxMap1.ZoomIn(0.5)
            ' A new zoom invalidates the recorded history. histo False makes the next previous
            ' press query the control again, and maxindex False makes it rebuild the table from
            ' scratch.
            histo1 = False
            memoindex1 = 0
            ' Re-enables the previous button for this group, which a history walk disables once it
            ' reaches index 0.
            ToolStripButton11.[Enabled] = True
            maxindex1 = False
        End If
        If princ = "geo" Then
            AxMap3.ZoomIn(0.5)
            histo3 = False
            memoindex3 = 0
            ToolStripButton11.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If
        If princ = "acp" Then
            AxMap2.ZoomIn(0.5)
            histo2 = False
            memoindex2 = 0
            ToolStripButton11.[Enabled] = True
            maxindex2 = False
            majcroix()
        End If
    End Sub
    ''' <summary>
    ''' Same map choice and history reset as button 4, but zooming out by 0.5 instead of in.
    ''' </summary>
    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        If princ = "form" Then
            AxMap1.ZoomOut(0.5)
            histo1 = False
            memoindex1 = 0
            ToolStripButton11.[Enabled] = True
            maxindex1 = False
        End If

        If princ = "geo" Then
            AxMap3.ZoomOut(0.5)
            histo3 = False
            memoindex3 = 0
            ToolStripButton11.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If

        If princ = "acp" Then
            AxMap2.ZoomOut(0.5)
            histo2 = False
            memoindex2 = 0
            ToolStripButton11.[Enabled] = True
            maxindex2 = False
            majcroix()
        End If
    End Sub
    ''' <summary>
    ''' For the two GIS maps this zooms to all visible layers. For AxMap1 ("form") it calls
    ''' afficherformchoix instead, as buttons 14 and 18 also do whenever their target is AxMap1.
    ''' </summary>
    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs) Handles ToolStripButton10.Click
        If princ = "form" Then
            afficherformchoix()
            histo1 = False
            memoindex1 = 0
            ToolStripButton11.[Enabled] = True
            maxindex1 = False
        End If
        If princ = "geo" Then
            AxMap3.ZoomToMaxVisibleExtents()
            histo3 = False
            memoindex3 = 0
            ToolStripButton11.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If
        If princ = "acp" Then
            AxMap2.ZoomToMaxVisibleExtents()
            histo2 = False
            memoindex2 = 0
            ToolStripButton11.[Enabled] = True
            maxindex2 = False
            majcroix()
        End If
    End Sub
    ''' <summary>
    ''' Second toolbar group: the target is AxMap2 in both "form" and "geo" modes and AxMap1 in
    ''' "acp". Button 15 is this group's previous button.
    ''' </summary>
    Private Sub ToolStripButton12_Click(sender As Object, e As EventArgs) Handles ToolStripButton12.Click
        If princ = "form" Then
            AxMap2.ZoomIn(0.5)
            histo2 = False
            memoindex2 = 0
            ToolStripButton15.[Enabled] = True
            maxindex2 = False
            ' In "form" mode AxMap2 only gets the majcroix refresh when Interfacex is 3. In "geo"
            ' mode it always gets it.
            If Interfacex = 3 Then
                majcroix()
            End If
        End If
        If princ = "geo" Then
            AxMap2.ZoomIn(0.5)
            histo2 = False
            memoindex2 = 0
            ToolStripButton15.[Enabled] = True
            maxindex2 = False
            majcroix()
        End If
        If princ = "acp" Then
            AxMap1.ZoomIn(0.5)
            histo1 = False
            memoindex1 = 0
            ToolStripButton15.[Enabled] = True
            maxindex1 = False
        End If
    End Sub
    ''' <summary>
    ''' Zoom-out twin of button 12, with the same targets and the same Interfacex check.
    ''' </summary>
    Private Sub ToolStripButton13_Click(sender As Object, e As EventArgs) Handles ToolStripButton13.Click
        If princ = "form" Then
            AxMap2.ZoomOut(0.5)
            histo2 = False
            memoindex2 = 0
            ToolStripButton15.[Enabled] = True
            maxindex2 = False
            If Interfacex = 3 Then
                majcroix()
            End If
        End If
        If princ = "geo" Then
            AxMap2.ZoomOut(0.5)
            histo2 = False
            memoindex2 = 0
            ToolStripButton15.[Enabled] = True
            maxindex2 = False
            majcroix()
        End If
        If princ = "acp" Then
            AxMap1.ZoomOut(0.5)
            histo1 = False
            memoindex1 = 0
            ToolStripButton15.[Enabled] = True
            maxindex1 = False
        End If
    End Sub

    ''' <summary>
    ''' Full-extent button of the second group. In "acp" the target is AxMap1, so it calls
    ''' afficherformchoix rather than ZoomToMaxVisibleExtents.
    ''' </summary>
    Private Sub ToolStripButton14_Click(sender As Object, e As EventArgs) Handles ToolStripButton14.Click
        If princ = "form" Then
            AxMap2.ZoomToMaxVisibleExtents()
            histo2 = False
            memoindex2 = 0
            ToolStripButton15.[Enabled] = True
            maxindex2 = False
            If Interfacex = 3 Then
                majcroix()
            End If
        End If
        If princ = "geo" Then
            AxMap2.ZoomToMaxVisibleExtents()
            histo2 = False
            memoindex2 = 0
            ToolStripButton15.[Enabled] = True
            maxindex2 = False
            majcroix()
        End If
        If princ = "acp" Then
            afficherformchoix()
            histo1 = False
            memoindex1 = 0
            ToolStripButton15.[Enabled] = True
            maxindex1 = False
        End If
    End Sub
    ''' <summary>
    ''' Previous-extent button of the second group. Only the "geo" and "acp" branches keep a history
    ''' table, while "form" just asks AxMap2 to step back.
    ''' </summary>
    Private Sub ToolStripButton15_Click(sender As Object, e As EventArgs) Handles ToolStripButton15.Click
        If princ = "form" Then
            ' This branch neither touches memotab2 nor disables the button, so it can be pressed
            ' indefinitely.
            AxMap2.CursorMode = tkCursorMode.cmNone
            AxMap2.ZoomToPrev()
        End If
        If princ = "geo" Then
            ToolStripButton41.[Enabled] = True
            ' While histo2 is False the control's own history is used and the result is copied
            ' into memotab2. When it is True, memotab2 is replayed by hand instead.
            If histo2 = False Then
                ' The extents are captured before stepping back, because after ZoomToPrev only the
                ' earlier view is available.
                Dim extentpred As Extents = New Extents
                extentpred = AxMap2.Extents
                ' The index returned by ZoomToPrev becomes the row in memotab2 where the view just
                ' reached is stored.
                memoindex2 = AxMap2.ZoomToPrev()
                ' Only the first previous press after a zoom seeds the table. maxhisto2 remembers
                ' the index reached on that first step.
                If maxindex2 = False Then
                    maxindex2 = True
                    maxhisto2 = memoindex2
                    ' Array.Clear counts across the flattened two-dimensional array, so this
                    ' zeroes 20 elements in row-major order, not 20 rows.
                    Array.Clear(memotab2, 0, 20)
                    ' The view from before the step goes one row above the returned index. For
                    ' example, if ZoomToPrev returns 3, the old view lands in row 4 and the new
                    ' view in row 3.
                    memotab2(memoindex2 + 1, 0) = extentpred.xMin
                    memotab2(memoindex2 + 1, 1) = extentpred.yMin
                    memotab2(memoindex2 + 1, 2) = extentpred.xMax
                    memotab2(memoindex2 + 1, 3) = extentpred.yMax
                End If
                axmap2ext = AxMap2.Extents
                ' Each column holds one bound, in the order xMin, yMin, xMax, yMax, which is the
                ' order the replay branch reads back.
                memotab2(memoindex2, 0) = axmap2ext.xMin
                memotab2(memoindex2, 1) = axmap2ext.yMin
                memotab2(memoindex2, 2) = axmap2ext.xMax
                memotab2(memoindex2, 3) = axmap2ext.yMax
                ' Index 0 is the oldest view, so there is nothing further back to step to.
                If memoindex2 = 0 Then
                    ToolStripButton15.[Enabled] = False
                End If
            Else
                ' Replay walks memoindex2 down one row per press and never below 0. At 0 the
                ' branch does nothing.
                If memoindex2 > 0 Then
                    memoindex2 = memoindex2 - 1
                    Dim axmap2extpred As Extents
                    Dim x1 As Double = memotab2(memoindex2, 0)
                    Dim y1 As Double = memotab2(memoindex2, 1)
                    Dim x2 As Double = memotab2(memoindex2, 2)
                    Dim y2 As Double = memotab2(memoindex2, 3)
                    axmap2extpred = New Extents
                    ' The table keeps only x and y, so both z bounds are set to 0.
                    axmap2extpred.SetBounds(x1, y1, 0, x2, y2, 0)
                    AxMap2.Extents = axmap2extpred
                    If memoindex2 = 0 Then
                        ToolStripButton15.[Enabled] = False
                    End If
                End If
            End If
            ' Runs after either branch, so the cross-hair refresh sees the restored AxMap2
            ' extents.
            majcroix()
        End If
        ' Same history scheme as the "geo" branch but for AxMap1 with memotab1. Unlike the "geo"
        ' branch, it sets the cursor mode to cmNone first and is not followed by majcroix.
        If princ = "acp" Then
            AxMap1.CursorMode = tkCursorMode.cmNone
            ToolStripButton41.[Enabled] = True
            If histo1 = False Then
                Dim extentpred As Extents = New Extents
                extentpred = AxMap1.Extents
                memoindex1 = AxMap1.ZoomToPrev
                If maxindex1 = False Then
                    maxindex1 = True
                    maxhisto1 = memoindex1
                    Array.Clear(memotab1, 0, 20)
                    memotab1(memoindex1 + 1, 0) = extentpred.xMin
                    memotab1(memoindex1 + 1, 1) = extentpred.yMin
                    memotab1(memoindex1 + 1, 2) = extentpred.xMax
                    memotab1(memoindex1 + 1, 3) = extentpred.yMax
                End If
                axmap1ext = AxMap1.Extents
                memotab1(memoindex1, 0) = axmap1ext.xMin
                memotab1(memoindex1, 1) = axmap1ext.yMin
                memotab1(memoindex1, 2) = axmap1ext.xMax
                memotab1(memoindex1, 3) = axmap1ext.yMax
                If memoindex1 = 0 Then
                    ToolStripButton15.[Enabled] = False
                End If
            Else
                If memoindex1 > 0 Then
                    memoindex1 = memoindex1 - 1
                    Dim axmap1extpred As Extents
                    Dim x1 As Double = memotab1(memoindex1, 0)
                    Dim y1 As Double = memotab1(memoindex1, 1)
                    Dim x2 As Double = memotab1(memoindex1, 2)
                    Dim y2 As Double = memotab1(memoindex1, 3)
                    axmap1extpred = New Extents
                    axmap1extpred.SetBounds(x1, y1, 0, x2, y2, 0)
                    AxMap1.Extents = axmap1extpred
                    If memoindex1 = 0 Then
                        ToolStripButton15.[Enabled] = False
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Third toolbar group: the target is AxMap3 for "form" and "acp" and AxMap1 for "geo". Button
    ''' 19 is its previous button.
    ''' </summary>
    Private Sub ToolStripButton16_Click(sender As Object, e As EventArgs) Handles ToolStripButton16.Click
        If princ = "form" Then
            AxMap3.ZoomIn(0.5)
            histo3 = False
            memoindex3 = 0
            ' Button 45 is switched off by every zoom in this group and switched back on by each
            ' press of button 19.
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If
        If princ = "geo" Then
            AxMap1.ZoomIn(0.5)
            histo1 = False
            memoindex1 = 0
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex1 = False
        End If
        If princ = "acp" Then
            AxMap3.ZoomIn(0.5)
            histo3 = False
            memoindex3 = 0
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If
    End Sub
    ''' <summary>
    ''' Zoom-out twin of button 16, with the same targets and button states.
    ''' </summary>
    Private Sub ToolStripButton17_Click(sender As Object, e As EventArgs) Handles ToolStripButton17.Click
        If princ = "form" Then
            AxMap3.ZoomOut(0.5)
            histo3 = False
            memoindex3 = 0
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If

        If princ = "geo" Then
            AxMap1.ZoomOut(0.5)
            histo1 = False
            memoindex1 = 0
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex1 = False
        End If

        If princ = "acp" Then
            AxMap3.ZoomOut(0.5)
            histo3 = False
            memoindex3 = 0
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If
    End Sub
    ''' <summary>
    ''' Full-extent button of the third group. In "geo" its target is AxMap1, so afficherformchoix
    ''' is called instead of a zoom.
    ''' </summary>
    Private Sub ToolStripButton18_Click(sender As Object, e As EventArgs) Handles ToolStripButton18.Click
        If princ = "form" Then
            AxMap3.ZoomToMaxVisibleExtents()
            histo3 = False
            memoindex3 = 0
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If
        If princ = "geo" Then
            afficherformchoix()
            histo1 = False
            memoindex1 = 0
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex1 = False
        End If
        If princ = "acp" Then
            AxMap3.ZoomToMaxVisibleExtents()
            histo3 = False
            memoindex3 = 0
            ToolStripButton45.[Enabled] = False
            ToolStripButton19.[Enabled] = True
            maxindex3 = False
            majcroix()
        End If
    End Sub

    ''' <summary>
    ''' Previous-extent button of the third group. It uses the same table scheme as button 15, with
    ''' memotab3 for AxMap3 ("form", "acp") and memotab1 for AxMap1 ("geo").
    ''' </summary>
    Private Sub ToolStripButton19_Click(sender As Object, e As EventArgs) Handles ToolStripButton19.Click
        If princ = "form" Then
            AxMap3.CursorMode = tkCursorMode.cmNone
            ' Enabled before the history work, so button 45 is on after any press, even one that
            ' finds nothing to step back to.
            ToolStripButton45.[Enabled] = True
            If histo3 = False Then
                Dim extentpred As Extents = New Extents
                extentpred = AxMap3.Extents
                memoindex3 = AxMap3.ZoomToPrev
                If maxindex3 = False Then
                    ' The clear comes before the flag here, unlike the other branches. Both orders
                    ' leave the same state, since nothing reads maxindex3 in between.
                    Array.Clear(memotab3, 0, 20)
                    maxindex3 = True
                    maxhisto3 = memoindex3
                    memotab3(memoindex3 + 1, 0) = extentpred.xMin
                    memotab3(memoindex3 + 1, 1) = extentpred.yMin
                    memotab3(memoindex3 + 1, 2) = extentpred.xMax
                    memotab3(memoindex3 + 1, 3) = extentpred.yMax
                End If
                axmap3ext = AxMap3.Extents
                memotab3(memoindex3, 0) = axmap3ext.xMin
                memotab3(memoindex3, 1) = axmap3ext.yMin
                memotab3(memoindex3, 2) = axmap3ext.xMax
                memotab3(memoindex3, 3) = axmap3ext.yMax
                If memoindex3 = 0 Then
                    ToolStripButton19.[Enabled] = False
                End If
            Else
                If memoindex3 > 0 Then
                    memoindex3 = memoindex3 - 1
                    Dim axmap3extpred As Extents
                    Dim x1 As Double = memotab3(memoindex3, 0)
                    Dim y1 As Double = memotab3(memoindex3, 1)
                    Dim x2 As Double = memotab3(memoindex3, 2)
                    Dim y2 As Double = memotab3(memoindex3, 3)
                    axmap3extpred = New Extents
                    axmap3extpred.SetBounds(x1, y1, 0, x2, y2, 0)
                    AxMap3.Extents = axmap3extpred
                    If memoindex3 = 0 Then
                        ToolStripButton19.[Enabled] = False
                    End If
                End If
            End If
            majcroix()
        End If
        ' Shares memotab1, memoindex1 and histo1 with button 15's "acp" branch. Both buttons
        ' target AxMap1, in different modes.
        If princ = "geo" Then
            AxMap1.CursorMode = tkCursorMode.cmNone
            ToolStripButton45.[Enabled] = True
            If histo1 = False Then
                Dim extentpred As Extents = New Extents
                extentpred = AxMap1.Extents
                memoindex1 = AxMap1.ZoomToPrev
                If maxindex1 = False Then
                    maxindex1 = True
                    maxhisto1 = memoindex1
                    Array.Clear(memotab1, 0, 20)
                    memotab1(memoindex1 + 1, 0) = extentpred.xMin
                    memotab1(memoindex1 + 1, 1) = extentpred.yMin
                    memotab1(memoindex1 + 1, 2) = extentpred.xMax
                    memotab1(memoindex1 + 1, 3) = extentpred.yMax
                End If
                axmap1ext = AxMap1.Extents
                memotab1(memoindex1, 0) = axmap1ext.xMin
                memotab1(memoindex1, 1) = axmap1ext.yMin
                memotab1(memoindex1, 2) = axmap1ext.xMax
                memotab1(memoindex1, 3) = axmap1ext.yMax
                If memoindex1 = 0 Then
                    ' Only button 19 is disabled here, even though the shared memotab1 history is
                    ' also stepped by button 15 in "acp" mode.
                    ToolStripButton19.[Enabled] = False
                End If
            Else
                If memoindex1 > 0 Then
                    memoindex1 = memoindex1 - 1
                    Dim axmap1extpred As Extents
                    Dim x1 As Double = memotab1(memoindex1, 0)
                    Dim y1 As Double = memotab1(memoindex1, 1)
                    Dim x2 As Double = memotab1(memoindex1, 2)
                    Dim y2 As Double = memotab1(memoindex1, 3)
                    axmap1extpred = New Extents
                    axmap1extpred.SetBounds(x1, y1, 0, x2, y2, 0)
                    AxMap1.Extents = axmap1extpred
                    If memoindex1 = 0 Then
                        ToolStripButton19.[Enabled] = False
                    End If
                End If
            End If
        End If
        ' Identical to the "form" branch: both modes put AxMap3 in the third slot.
        If princ = "acp" Then
            AxMap3.CursorMode = tkCursorMode.cmNone
            ToolStripButton45.[Enabled] = True
            If histo3 = False Then
                Dim extentpred As Extents = New Extents
                extentpred = AxMap3.Extents
                memoindex3 = AxMap3.ZoomToPrev
                If maxindex3 = False Then
                    maxindex3 = True
                    maxhisto3 = memoindex3
                    Array.Clear(memotab3, 0, 20)
                    memotab3(memoindex3 + 1, 0) = extentpred.xMin
                    memotab3(memoindex3 + 1, 1) = extentpred.yMin
                    memotab3(memoindex3 + 1, 2) = extentpred.xMax
                    memotab3(memoindex3 + 1, 3) = extentpred.yMax
                End If
                axmap3ext = AxMap3.Extents
                memotab3(memoindex3, 0) = axmap3ext.xMin
                memotab3(memoindex3, 1) = axmap3ext.yMin
                memotab3(memoindex3, 2) = axmap3ext.xMax
                memotab3(memoindex3, 3) = axmap3ext.yMax
                If memoindex3 = 0 Then
                    ToolStripButton19.[Enabled] = False
                End If
            Else
                If memoindex3 > 0 Then
                    memoindex3 = memoindex3 - 1
                    Dim axmap3extpred As Extents
                    Dim x1 As Double = memotab3(memoindex3, 0)
                    Dim y1 As Double = memotab3(memoindex3, 1)
                    Dim x2 As Double = memotab3(memoindex3, 2)
                    Dim y2 As Double = memotab3(memoindex3, 3)
                    axmap3extpred = New Extents
                    axmap3extpred.SetBounds(x1, y1, 0, x2, y2, 0)
                    AxMap3.Extents = axmap3extpred
                    If memoindex3 = 0 Then
                        ToolStripButton19.[Enabled] = False
                    End If
                End If
            End If
            majcroix()
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the first map ends an ongoing distance measurement and wipes everything it
    ''' drew.
    ''' </summary>
    Private Sub AxMap1_DblClick(sender As Object, e As EventArgs) Handles AxMap1.DblClick
        ' Runs only when at least one of the three maps holds a layer.
        If AxMap1.NumLayers > 0 Or AxMap2.NumLayers > 0 Or AxMap3.NumLayers > 0 Then
            If mesureok = True Then
                AxMap1.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
                dist = Nothing
                distec = Nothing
                ' ReDim without Preserve gives fresh zeroed tables of 1001 by 3 for the measured
                ' points, so the previous measurement is discarded.
                ReDim dist(0 To 1000, 0 To 2)
                ReDim distec(0 To 1000, 0 To 2)
                numdist = 0
                totaldist = 0

                ' Removes the temporary drawing on draw_hndl1 before the line shapes themselves
                ' are deleted.
                AxMap1.ClearDrawing(draw_hndl1)
                Dim sf As Shapefile = AxMap1.GetObject(layerhandleligne)
                ' The count is read once before the loop because NumShapes shrinks with each
                ' deletion. An empty shapefile skips the loop.
                Dim ns As Integer = sf.NumShapes
                For i As Integer = 0 To ns - 1
                    ' Deleting index 0 each time works because the remaining shapes shift down, so
                    ' ns deletions empty the layer.
                    sf.EditDeleteShape(0)
                Next
                ' Redraw makes the removal of the line and drawing visible at once.
                AxMap1.Redraw()
                ' Clears the text shown in the measurement window so it matches the emptied
                ' tables.
                Mesure.RichTextBox1.Text = ""
                deplacement = False
            End If
        End If
    End Sub

End Class
