' Converts a DXF drawing into a KML document on a background worker, and holds the form's handlers
' for conversion options, cancellation, help, mail and update checks. The control handlers write
' the offset and tessellation settings into form fields, and the worker reads those fields when it
' runs. The worker reads the file with the offsets and checks it with the same offsets. It then
' walks the layers in order and builds one KML folder per layer from the entity types whose check
' boxes are ticked. Style counters live across the layer loop, so every style id in a run is
' distinct, and cancellation is polled between stages and layers, so the document is saved only
' after every layer is done.
Imports System.Net


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Value type that groups a name, X, Y and Z coordinates, and a text code.
    ''' </summary>
    Public Structure listPoint
        Dim name As String
        Dim X, Y, Z As Double
        Dim Code As String
    End Structure

    ''' <summary>
    ''' Release text compared for exact equality with the downloaded version string in
    ''' CheckForUpdate_LinkClicked.
    ''' </summary>
    Private LatestVersion As String
    ''' <summary>
    ''' When True, each text or mtext entity gets its own style, sized from the entity's own height.
    ''' When False, a layer's text and mtext placemarks share one style built from TextHeight.
    ''' </summary>
    Private UseTextLabels As Boolean
    ''' <summary>
    ''' Written as 0 or 1 by CheckBox6 and copied into the tessellate value of every generated path.
    ''' </summary>
    Private Tessellate As Integer
    ''' <summary>
    ''' Width given to every path style the worker creates, for lines and both polyline kinds alike.
    ''' </summary>
    Private LineWidth As Double
    ''' <summary>
    ''' Latest status message; the worker overwrites it before each ReportProgress call and passes
    ''' it as the user state.
    ''' </summary>
    Private StatusText As String
    ''' <summary>
    ''' Set from NumericUpDown_dx and NumericUpDown_dy. The worker hands both offsets to readFile
    ''' and to checkEgsa, so the same shift applies when the file is read and when it is checked.
    ''' </summary>
    Private OffsetX As Double
    Private OffsetY As Double

    ''' <summary>
    ''' Entity filters read by the worker: 1 is points, 3 lines, 4 texts, 5 mtexts and 2 both
    ''' polyline kinds. Checkbox 6 only drives Tessellate through its CheckedChanged handler.
    ''' </summary>
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Each stage sets StatusText, pauses, then reports progress, and a pending cancel at any check
    ''' exits with e.Cancel set and nothing saved. For each layer, every enabled entity list is
    ''' scanned in full for entities whose layerName matches, so the work grows with layers times
    ''' entities.
    ''' </summary>
    Private Sub ConvertWorker_DoWork(ByVal sender As Object, _
                        ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim styleIndex As Integer = 1
        Dim pathIndex As Integer = 1
        Dim TxtstyleIndex As Integer = 1
        Dim layerIndex As Integer
        Dim progress As Integer = 0
        ' Maps the selected unit code to the icon path used by point styles; any other value
        ' leaves IconPath as it already was.
        Select Case SelectedUnit
            Case "epipedo19"
                IconPath = "left"
            Case "epipedo5"
                IconPath = "right"
            Case "epipedo7"
                IconPath = "center"
            Case "epipedo8"
                IconPath = "default"
        End Select

        Dim dxfDocument As New DXF.Document
        Dim kmlDocument As New KML.Document


        Dim layer As DXF.dxfLayer
        ' Supplies latwgs and lonwgs, which every placemark and path uses to turn drawing X,Y into
        ' latitude and longitude; Z values are copied without conversion.
        Dim converter1 As New CoordinateConverter
        ' Style ids are kept outside the layer loop: each path or text placemark takes the id
        ' assigned last, so later entities in a layer reuse the style made for the first one.
        Dim styleId As String
        Dim styleIdforTXT As String
        styleIdforTXT = ""
        styleId = ""

        StatusText = "Analyzying DXF-file, Adding extended entity data..."
        progress = 1
        Threading.Thread.Sleep(1000)
        ConversionWorker.ReportProgress(progress, StatusText)
        ' Reads the DXF with the current offsets before any check; a cancel request is only
        ' noticed after this call returns.
        dxfDocument.readFile(InputPath, OffsetX, OffsetY) 'Reading DXF file

        If ConversionWorker.CancellationPending Then
            e.Cancel = True
            Exit Sub
        Else


            StatusText = "Checking input parameters correctly..."
            progress = 2
            Threading.Thread.Sleep(1000)
            ConversionWorker.ReportProgress(progress, StatusText)

            ' A failed check reports 100 percent with the error text, waits a further 2.5 seconds,
            ' then cancels, so the run ends like a user cancel and no KML is saved.
            If DXF.checkEgsa(dxfDocument, OffsetX, OffsetY) = False Then
                StatusText = "Error: Input parameters failed..."
                progress = 100
                Threading.Thread.Sleep(1000)
                ConversionWorker.ReportProgress(progress, StatusText)
                Threading.Thread.Sleep(2500)
                ConversionWorker.CancelAsync()
                e.Cancel = True
                Exit Sub
            End If

            If ConversionWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            Else

                StatusText = "Generating KML-file..."
                progress = 3
                Threading.Thread.Sleep(1000)
                ConversionWorker.ReportProgress(progress, StatusText)


                Threading.Thread.Sleep(1000)

                kmlDocument.SetName(DocumentName) 'Document name

                If ConversionWorker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                Else
                    ' Counts from 1, so the first layer already reports progress above the stage-3
                    ' value.
                    layerIndex = 1
                    For Each layer In dxfDocument.layersList
                        If ConversionWorker.CancellationPending Then
                            e.Cancel = True
                            Exit Sub
                        Else

                            StatusText = "Converting layer " & layer.name
                            ' Spreads 96 points across the layers, with the Double result rounded
                            ' into the Integer. With three layers the reports are 3+32=35, then 67
                            ' and 99. An empty layersList skips the loop, so this division never
                            ' runs with a zero count.
                            progress = 3 + 96 / dxfDocument.layersList.Count * layerIndex
                            layerIndex += 1
                            Threading.Thread.Sleep(100)
                            ConversionWorker.ReportProgress(progress, StatusText)


                            ' One folder per layer, added to the document after all entity kinds
                            ' are processed, even if it stays empty.
                            Dim folder As New KML.folder
                            ' Only the first matching entity of each kind creates a style. ifLine
                            ' and ifText are shared across kinds, so polylines reuse a line style
                            ' and mtexts reuse a text style already made in this layer.
                            Dim ifPoint As Boolean = False
                            Dim ifLine As Boolean = False
                            Dim ifText As Boolean = False

                            folder.setName(layer.name) 'Layer name

                            ' Point placemarks: the first matching point adds one style with the
                            ' layer color, IconScale and IconPath, and every matching point in the
                            ' layer references it.
                            If CheckBox1.Checked Then
                                Dim styleId2 As String
                                styleId2 = ""
                                Dim st As New KML.placemarkStyle
                                Dim pt As New DXF.dxfPoint
                                For Each pt In dxfDocument.pointsList
                                    If pt.layerName = layer.name Then
                                        If ifPoint = False Then
                                            ' Ids count up across layers, for example style_p_1
                                            ' for the first layer with points and style_p_2 for
                                            ' the next.
                                            styleId2 = "style_p_" & styleIndex.ToString
                                            styleIndex += 1
                                            st.styleName = styleId2
                                            st.color = layer.rgbColor
                                            st.iconScale = IconScale
                                            st.iconPath = IconPath

                                            folder.addPlacemarkStyle(st)
                                            ifPoint = True
                                        End If
                                        Dim pl As New KML.Placemark
                                        ' Placemarks keep latitude and longitude in separate
                                        ' fields, while paths below store longitude first.
                                        pl.lat = converter1.latwgs(pt.X, pt.Y)
                                        pl.lng = converter1.lonwgs(pt.X, pt.Y)
                                        pl.z = pt.Z
                                        pl.styleName = styleId2
                                        pl.altitudeMode = AltitudeMode
                                        folder.addPlacemark(pl)

                                    End If
                                Next
                            End If

                            ' Line entities become two-point paths, and the first matching line in
                            ' the layer creates the shared path style.
                            If CheckBox3.Checked Then

                                ifPoint = False

                                Dim st As New KML.pathStyle
                                Dim ln As New DXF.dxfLine

                                For Each ln In dxfDocument.linesList
                                    If ln.layerName = layer.name Then


                                        If ifLine = False Then
                                            styleId = "style_l_" & pathIndex.ToString
                                            pathIndex += 1


                                            st.styleName = styleId
                                            st.color = layer.rgbColor
                                            st.lineWidth = LineWidth

                                            folder.addPathStyle(st)
                                            ifLine = True
                                        End If
                                        Dim lns As New KML.Path
                                        ' Coordinates are flattened as lon, lat, z per vertex, so
                                        ' one line yields six values: start, then end.
                                        Dim coords As New List(Of Double)
                                        coords.Add(converter1.lonwgs(ln.X1, ln.Y1))
                                        coords.Add(converter1.latwgs(ln.X1, ln.Y1))
                                        coords.Add(ln.Z1)
                                        coords.Add(converter1.lonwgs(ln.X2, ln.Y2))
                                        coords.Add(converter1.latwgs(ln.X2, ln.Y2))
                                        coords.Add(ln.Z2)
                                        lns.coordinates = coords
                                        ' Tessellate is 0 or 1 from CheckBox6 and is applied to
                                        ' each path.
                                        lns.tessellate = Tessellate
                                        lns.styleName = styleId
                                        lns.altitudeMode = AltitudeMode
                                        folder.addPath(lns)

                                    End If
                                Next

                            End If


                            If CheckBox4.Checked Then

                                ifPoint = False

                                ' Without labels, the layer's texts share one style that uses the
                                ' global TextHeight.
                                If Not UseTextLabels Then
                                    Dim st As New KML.placemarkStyle
                                    Dim t As New DXF.dxfText
                                    For Each t In dxfDocument.textsList
                                        If t.layerName = layer.name Then
                                            If ifText = False Then
                                                styleIdforTXT = "style_t_" & TxtstyleIndex

                                                TxtstyleIndex += 1


                                                st.styleName = styleIdforTXT

                                                st.color = layer.rgbColor

                                                ' The icon gets scale 0; the placemark's name
                                                ' carries the entity text.
                                                st.iconScale = 0

                                                st.iconPath = "http://maps.google.com/mapfiles/kml/pal3/icon1.png"

                                                st.textHeight = TextHeight

                                                folder.addPlacemarkStyle(st)
                                                ifText = True
                                            End If
                                            Dim pl As New KML.Placemark
                                            pl.lat = converter1.latwgs(t.X, t.Y)
                                            pl.lng = converter1.lonwgs(t.X, t.Y)
                                            pl.z = t.Z
                                            pl.styleName = styleIdforTXT
                                            pl.altitudeMode = AltitudeMode
                                            pl.name = t.Text
                                            folder.addPlacemark(pl)


                                        End If
                                    Next
                                End If


                                ' With labels, every text gets its own style and id (style_t_d1,
                                ' style_t_d2, ...) because its height comes from the entity, so
                                ' the number of styles equals the number of texts.
                                If UseTextLabels = True Then
                                    Dim t As New DXF.dxfText
                                    For Each t In dxfDocument.textsList
                                        If t.layerName = layer.name Then
                                            ' A new style object per text keeps each added style
                                            ' distinct.
                                            Dim st As New KML.placemarkStyle
                                            styleIdforTXT = "style_t_d" & TxtstyleIndex

                                            TxtstyleIndex += 1

                                            st.styleName = styleIdforTXT

                                            st.color = layer.rgbColor

                                            st.iconScale = 0

                                            st.iconPath = "http://maps.google.com/mapfiles/kml/pal3/icon6.png"

                                            st.textHeight = t.Height


                                            folder.addPlacemarkStyle(st)

                                            Dim pl As New KML.Placemark

                                            pl.lat = converter1.latwgs(t.X, t.Y)
                                            pl.lng = converter1.lonwgs(t.X, t.Y)
                                            pl.z = t.Z
                                            pl.styleName = styleIdforTXT
                                            pl.altitudeMode = AltitudeMode
                                            pl.name = t.Text
                                            folder.addPlacemark(pl)

                                        End If
                                    Next
                                End If

                            End If


                            ' Mtext mirrors the text branch. If a text in this layer already set
                            ' ifText, mtexts without labels reuse that style_t_ id instead of
                            ' making a style_mt_ one.
                            If CheckBox5.Checked Then

                                ifPoint = False

                                If Not UseTextLabels Then
                                    Dim st As New KML.placemarkStyle
                                    Dim t As New DXF.dxfMtext
                                    For Each t In dxfDocument.mtextsList
                                        If t.layerName = layer.name Then
                                            If ifText = False Then
                                                styleIdforTXT = "style_mt_" & TxtstyleIndex

                                                TxtstyleIndex += 1


                                                st.styleName = styleIdforTXT

                                                st.color = layer.rgbColor

                                                st.iconScale = 0

                                                st.iconPath = "http://maps.google.com/mapfiles/kml/pal3/icon1.png"

                                                st.textHeight = TextHeight

                                                folder.addPlacemarkStyle(st)
                                                ifText = True
                                            End If
                                            Dim pl As New KML.Placemark
                                            pl.lat = converter1.latwgs(t.X, t.Y)
                                            pl.lng = converter1.lonwgs(t.X, t.Y)
                                            pl.z = t.Z
                                            pl.styleName = styleIdforTXT
                                            pl.altitudeMode = AltitudeMode
                                            pl.name = t.Text
                                            folder.addPlacemark(pl)


                                        End If
                                    Next
                                End If


                                ' Per-entity mtext styles draw from the same TxtstyleIndex counter
                                ' as texts, so their numbers continue after the text styles.
                                If UseTextLabels Then

                                    Dim t As New DXF.dxfMtext
                                    For Each t In dxfDocument.mtextsList
                                        If t.layerName = layer.name Then
                                            Dim st As New KML.placemarkStyle
                                            styleIdforTXT = "style_mt_d" & TxtstyleIndex


                                            TxtstyleIndex += 1


                                            st.styleName = styleIdforTXT

                                            st.color = layer.rgbColor

                                            st.iconScale = 0

                                            st.iconPath = "http://maps.google.com/mapfiles/kml/pal3/icon6.png"

                                            st.textHeight = t.Height

                                            folder.addPlacemarkStyle(st)

                                            Dim pl As New KML.Placemark
                                            pl.lat = converter1.latwgs(t.X, t.Y)
                                            pl.lng = converter1.lonwgs(t.X, t.Y)
                                            pl.z = t.Z
                                            pl.styleName = styleIdforTXT
                                            pl.altitudeMode = AltitudeMode
                                            pl.name = t.Text
                                            folder.addPlacemark(pl)

                                        End If
                                    Next

                                End If
                            End If


                            ' Both polyline kinds are gated by CheckBox2 and reuse the layer's
                            ' path style once one exists, including a style made for lines.
                            If CheckBox2.Checked Then

                                ifPoint = False
                                Dim st As New KML.pathStyle
                                Dim pln As New DXF.dxfPolyline
                                For Each pln In dxfDocument.polylinesList
                                    If pln.layerName = layer.name Then
                                        If ifLine = False Then
                                            styleId = "style_pl_" & pathIndex
                                            pathIndex += 1
                                            st.styleName = styleId
                                            st.color = layer.rgbColor
                                            st.lineWidth = LineWidth
                                            folder.addPathStyle(st)
                                            ifLine = True
                                        End If
                                        Dim lns As New KML.Path
                                        Dim coords As New List(Of Double)
                                        ' Vertices hold X,Y,Z triples, so a list of 6 values gives
                                        ' two vertices at i3 = 0 and 3; each vertex's X,Y are
                                        ' converted and its own Z is kept.
                                        For i3 As Integer = 0 To pln.Vertices.Count - 1 Step 3
                                            coords.Add(converter1.lonwgs(pln.Vertices.Item(i3), pln.Vertices.Item(i3 + 1)))
                                            coords.Add(converter1.latwgs(pln.Vertices.Item(i3), pln.Vertices.Item(i3 + 1)))
                                            coords.Add(pln.Vertices.Item(i3 + 2))
                                        Next
                                        lns.coordinates = coords
                                        lns.tessellate = Tessellate
                                        lns.styleName = styleId
                                        lns.altitudeMode = AltitudeMode
                                        folder.addPath(lns)
                                    End If
                                Next

                                ifPoint = False
                                ' Separate style object for lightweight polylines; it is added
                                ' only if no line or polyline style was made in this layer.
                                Dim stL As New KML.pathStyle
                                Dim lp As New DXF.dxfLwpolyline
                                For Each lp In dxfDocument.lwpolylinesList
                                    If lp.layerName = layer.name Then
                                        If ifLine = False Then
                                            styleId = "style_lp_" & pathIndex.ToString
                                            pathIndex += 1
                                            stL.styleName = styleId
                                            stL.color = layer.rgbColor
                                            stL.lineWidth = LineWidth
                                            folder.addPathStyle(stL)
                                            ifLine = True
                                        End If
                                        Dim lns As New KML.Path
                                        Dim coords As New List(Of Double)
                                        ' Vertices hold X,Y pairs only, so every point gets the
                                        ' single elevation; for example, 4 values give 2 points
                                        ' and 6 coordinates.
                                        For i3 As Integer = 0 To lp.Vertices.Count - 1 Step 2
                                            coords.Add(converter1.lonwgs(lp.Vertices.Item(i3), lp.Vertices.Item(i3 + 1)))
                                            coords.Add(converter1.latwgs(lp.Vertices.Item(i3), lp.Vertices.Item(i3 + 1)))
                                            coords.Add(lp.Elavation)
                                        Next
                                        ' A closed polyline repeats its first vertex at the end so
                                        ' the path returns to its start; an open one ends at its
                                        ' last vertex.
                                        If lp.Closed = True Then
                                            coords.Add(converter1.lonwgs(lp.Vertices.Item(0), lp.Vertices.Item(1)))
                                            coords.Add(converter1.latwgs(lp.Vertices.Item(0), lp.Vertices.Item(1)))
                                            coords.Add(lp.Elavation)
                                        End If
                                        lns.coordinates = coords
                                        lns.tessellate = Tessellate
                                        lns.styleName = styleId
                                        lns.altitudeMode = AltitudeMode
                                        folder.addPath(lns)
                                    End If
                                Next

                            End If

                            ' Added after all enabled kinds, so the folder holds only this layer's
                            ' styles and features.
                            kmlDocument.addFolder(folder)

                        End If

                    Next


                    ' Reached only when no cancellation was seen during the layer loop. 100 is
                    ' reported before saving, so an exception from save comes after completion is
                    ' shown.
                    StatusText = "Completed!"
                    ConversionWorker.ReportProgress(100, StatusText)
                    Threading.Thread.Sleep(1000)
                    kmlDocument.save() 'Save KMLfile

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the worker to stop. DoWork sees the request at its next CancellationPending check, so
    ''' the entity scans for the current layer still finish.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, _
                           ByVal e As System.EventArgs) _
        Handles Button9.Click
        If ConversionWorker.WorkerSupportsCancellation Then
            ConversionWorker.CancelAsync()
        End If

    End Sub

    ''' <summary>
    ''' Keeps Tessellate as an integer flag, 1 when checked and 0 otherwise, for the next
    ''' conversion.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(ByVal sender As Object, _
                          ByVal e As System.EventArgs) _
        Handles CheckBox6.CheckedChanged
        If CheckBox6.Checked = True Then
            Tessellate = 1
        Else
            Tessellate = 0
        End If

    End Sub

    ''' <summary>
    ''' Opens the system's default mail handler with a new message to the support address.
    ''' </summary>
    Private Sub OpenMailLink_LinkClicked(ByVal sender As Object, _
                           ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
        Handles LinkLabel1.LinkClicked
        Process.Start("mailto:" & "support@mail.example")


    End Sub

    ''' <summary>
    ''' Starts the help page through its file association; the relative name is resolved against the
    ''' process's current directory.
    ''' </summary>
    Private Sub OpenHelpPage_LinkClicked(ByVal sender As Object, _
                           ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
        Handles LinkLabel3.LinkClicked
        Process.Start("viewdxf.htm")
    End Sub

    ''' <summary>
    ''' Empty handler: clicking the picture box does nothing.
    ''' </summary>
    Private Sub HandlePictureBox9Click(ByVal sender As Object, _
                           ByVal e As System.EventArgs) _
        Handles PictureBox9.Click

    End Sub

    ''' <summary>
    ''' Downloads the published version text and compares it with LatestVersion. A match means up to
    ''' date; anything else shows a notice and opens the download site in the default browser.
    ''' </summary>
    Private Sub CheckForUpdate_LinkClicked(ByVal sender As Object, _
                           ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
        Handles LinkLabel4.LinkClicked

        Try
            Dim objDownWebClient As New Net.WebClient
            Dim releaseVersion As String = objDownWebClient.DownloadString("http://updates.example/version.txt")
            ' Exact, case-sensitive comparison, so any extra character, such as trailing
            ' whitespace, counts as a different release.
            If releaseVersion = LatestVersion Then
                MessageBox.Show("The current release of DXFViewer is the latest one." & vbCrLf & "No need to update this release!", _
                                "Information", MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)

            Else
                MessageBox.Show("Updated updates.example for getting the last release." & vbCrLf & "Click on ""Update"" link at tab ""Instruction""", _
                                "Release Update", MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)

                Process.Start("http://updates.example")
            End If

        Catch ex As Exception
            ' Every exception lands here, not only network failures, and shows the same
            ' no-connection warning.
            MessageBox.Show("No internet connection." & vbCrLf & _
                           "Make sure internet connection is available..." & vbCrLf & _
                           "Failed to check for a new release...", "Notification", MessageBoxButtons.OK, _
                           MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    Private Sub NumericUpDown_dx_ValueChanged(ByVal sender As Object, _
                           ByVal e As System.EventArgs) _
        Handles NumericUpDown_dx.ValueChanged
        ' Converts the control's Decimal value to Double; the stored offset is used by the next
        ' conversion.
        OffsetX = Convert.ToDouble(NumericUpDown_dx.Value)
    End Sub

    Private Sub NumericUpDown_dy_ValueChanged(ByVal sender As Object, _
                           ByVal e As System.EventArgs) _
        Handles NumericUpDown_dy.ValueChanged
        ' Same as the X handler, for the Y offset.
        OffsetY = Convert.ToDouble(NumericUpDown_dy.Value)


    End Sub


End Class
