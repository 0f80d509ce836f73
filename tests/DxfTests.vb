''' <summary>
''' Exercises the path from drawing to KML at three levels: a whole form run on the sample drawing,
''' the DXF reader and range filter on their own, and the KML writer and layer colours. The form
''' tests set the private paths by reflection and start the run with Button8. They then wait while
''' Ui pumps messages for the worker and read the box captions that Ui recorded. The reader test
''' checks the same drawing's entities, with offsets passed directly to readFile.
''' </summary>
Public Class DxfTests

    ''' <summary>
    ''' Every test here reads this file from the data folder beside the test assembly, so its
    ''' entities fix the expected numbers below.
    ''' </summary>
    Private Shared ReadOnly Drawing As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "drawing.dxf")

    ''' <summary>Form1 loaded, with the drawing and a new KML file chosen as Button3 and Button5 set them.</summary>
    Private Shared Function FormWithFiles(ByVal kml As String) As Form1
        Dim form As Form1 = Ui.Start()
        Ui.SetField(form, "InputPath", Drawing)
        form.TextBox1.Text = Drawing
        Ui.SetField(form, "DocumentName", kml)
        form.TextBox2.Text = kml
        ' StartTests shows that Button8 starts disabled, so it is enabled here by hand, as
        ' choosing both files would do.
        form.Button8.Enabled = True
        Return form
    End Function

    <Fact>
    Public Sub ConvertsTheDrawingLayerByLayerIntoKml()
        Dim kml As String = Ui.NewKmlPath()
        Dim form As Form1 = FormWithFiles(kml)
        Try
            Ui.Raise(form.PictureBox2, "OnClick", EventArgs.Empty)
            ' With offsets of 10 east and -20 north, the drawing's point at 476000, 4206000 is
            ' expected at 476010, 4205980.
            form.NumericUpDown_dx.Value = 10
            form.NumericUpDown_dy.Value = -20
            form.Button8.PerformClick()
            ' The conversion finishes on a worker, so the test pumps messages until the completion
            ' box has shown and been recorded.
            Ui.WaitFor(Function() Ui.Messages.Count > 0)
            Assert.StartsWith("Trabajo completado|", Ui.Messages.Single())
            Assert.Equal("Done!", form.Label4.Text)
            Assert.False(form.Panel1.Visible)

            ' The non-greedy match takes one folder at a time. The folders follow the layer order
            ' that readFile lists: Survey, then Roads.
            Dim folders = Regex.Matches(File.ReadAllText(kml), "<Folder><name>([^<]*)</name>(.*?)</Folder>")
            Assert.Equal({"Survey", "Roads"}, folders.Cast(Of Match).Select(Function(m) m.Groups(1).Value))
            Dim survey As String = folders(0).Groups(2).Value
            Dim roads As String = folders(1).Groups(2).Value

            Assert.Contains("<href>right</href>", survey)
            ' Survey has DXF colour 1, which the colour theory below maps to #ff0000ff. Roads has
            ' -5, which maps like 5 to #ffff0000.
            Assert.Contains("<color>#ff0000ff</color>", survey)
            Assert.Contains("<name>P1 north</name>", survey)
            Dim points = Ui.Coordinates(survey)
            ' AssertGrid turns the written lon and lat back into grid metres and allows 0.05 m, so
            ' the check does not depend on how many decimals the KML holds.
            Ui.AssertGrid(points(0), 0, 476010, 4205980)
            Assert.Equal(12.5, points(0)(2))
            Ui.AssertGrid(points(1), 0, 476020, 4205990)

            Assert.Contains("<color>#ffff0000</color>", roads)
            Dim paths = Ui.Coordinates(roads)
            Assert.Equal(3, paths.Count)
            ' The line, then the polyline, then the lightweight polyline closed back to its start.
            Ui.AssertGrid(paths(0), 0, 476510, 4206480)
            Ui.AssertGrid(paths(0), 3, 476610, 4206580)
            ' The third value of each triple is the entity's Z, written unchanged; the offsets
            ' move only x and y.
            Assert.Equal({1.0, 2.0}, {paths(0)(2), paths(0)(5)})
            ' readFile marks this polyline closed, yet its path holds only its two vertices, six
            ' values, without repeating the first.
            Assert.Equal(6, paths(1).Length)
            Ui.AssertGrid(paths(1), 0, 476110, 4206080)
            Ui.AssertGrid(paths(1), 3, 476210, 4206130)
            Assert.Equal({5.0, 6.0}, {paths(1)(2), paths(1)(5)})
            ' Three vertices plus the first one repeated give four triples, twelve values. Every
            ' triple's height is the single elevation, 7.
            Assert.Equal(12, paths(2).Length)
            Ui.AssertGrid(paths(2), 6, 476410, 4206380)
            ' The last triple equals the first, so the ring closes on its start.
            Assert.Equal(paths(2).Take(3), paths(2).Skip(9))
            Assert.Equal(7.0, paths(2)(2))
        Finally
            form.Dispose()
            File.Delete(kml)
        End Try
    End Sub

    <Fact>
    Public Sub CancelEndsTheRunWithoutWritingAFile()
        Dim kml As String = Ui.NewKmlPath()
        Dim form As Form1 = FormWithFiles(kml)
        Try
            form.Button8.PerformClick()
            ' Cancel is clicked right after the start. The run must report cancellation, enable
            ' Button8 again and leave no KML file.
            form.Button9.PerformClick()
            Ui.WaitFor(Function() Ui.Messages.Count > 0)
            Assert.StartsWith("Operación Cancelada|", Ui.Messages.Single())
            Assert.Equal("Cancel", form.Label4.Text)
            Assert.True(form.Button8.Enabled)
            Assert.False(File.Exists(kml))
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ReadFileCollectsEachEntityWithTheOffsetsUnderACommaCulture()
        Dim culture As CultureInfo = CultureInfo.CurrentCulture
        ' German culture uses a comma as the decimal separator. This checks that values such as
        ' 1.5 are still read as one and a half.
        CultureInfo.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim doc As New DXF.Document
            ' The reader adds the offsets itself: the raw point 476000, 4206000 becomes 476001.5,
            ' 4205998.
            doc.readFile(Drawing, 1.5, -2)
            ' Colours stay as the file's strings, so Roads keeps its minus sign here and is mapped
            ' to a KML colour only later.
            Assert.Equal({"Survey:1", "Roads:-5"}, doc.layersList.Select(Function(l) l.name & ":" & l.dxfColor))
            Dim pt As DXF.dxfPoint = doc.pointsList.Single()
            Assert.Equal({476001.5, 4205998, 12.5}, {pt.X, pt.Y, pt.Z})
            Assert.Equal("P1 north", doc.textsList.Single().Text)
            Assert.Equal(2.5, doc.textsList.Single().Height)
            ' The header's own 10/20/30 follow group 66 and are not vertices; a vertex's 70 does
            ' not change the polyline's closed flag.
            Dim pl As DXF.dxfPolyline = doc.polylinesList.Single()
            ' Each x, y pair is followed by its Z, 5 and then 6, and no offset is applied to the
            ' Z.
            Assert.Equal({476101.5, 4206098, 5, 476201.5, 4206148, 6}, pl.Vertices)
            Assert.True(pl.closed)
            Dim lw As DXF.dxfLwpolyline = doc.lwpolylinesList.Single()
            ' Lightweight vertices are x, y pairs only; their one elevation is held in Elavation.
            Assert.Equal({476301.5, 4206298, 476401.5, 4206298, 476401.5, 4206398}, lw.Vertices)
            Assert.True(lw.Closed)
            Assert.Equal(7.0, lw.Elavation)
            ' The LINE is the last entity before ENDSEC.
            Dim ln As DXF.dxfLine = doc.linesList.Single()
            Assert.Equal({476501.5, 4206498, 1, 476601.5, 4206598, 2}, {ln.X1, ln.Y1, ln.Z1, ln.X2, ln.Y2, ln.Z2})
            Assert.Equal("Roads", ln.layerName)
        Finally
            CultureInfo.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub CheckEgsaDropsWhatFallsOutsideTheRanges()
        ' Each list gets one entity inside the accepted ranges and one outside, and checkEgsa must
        ' remove the one outside and return True. The kept text at 80000.5, 3760000.5, against the
        ' dropped point at x 80000 and the dropped lightweight polyline at y 3760000, shows that
        ' those lower bounds are exclusive. A text with y 0 and an mtext with x 0 are dropped too.
        Dim doc As New DXF.Document
        doc.pointsList.AddRange({New DXF.dxfPoint With {.X = 476000, .Y = 4206000}, New DXF.dxfPoint With {.X = 80000, .Y = 4206000}})
        doc.linesList.AddRange({New DXF.dxfLine With {.X1 = 476000, .Y1 = 4206000, .X2 = 476100, .Y2 = 4206100},
                                New DXF.dxfLine With {.X1 = 476000, .Y1 = 4206000, .X2 = 476100, .Y2 = 4660000}})
        doc.polylinesList.AddRange({New DXF.dxfPolyline With {.Vertices = New List(Of Double) From {476000, 4206000, 0}},
                                    New DXF.dxfPolyline With {.Vertices = New List(Of Double) From {476000, 4206000, 0, 1050000, 4206000, 0}}})
        doc.lwpolylinesList.AddRange({New DXF.dxfLwpolyline With {.Vertices = New List(Of Double) From {476000, 4206000}},
                                      New DXF.dxfLwpolyline With {.Vertices = New List(Of Double) From {476000, 3760000}}})
        doc.textsList.AddRange({New DXF.dxfText With {.X = 80000.5, .Y = 3760000.5, .Text = "in"}, New DXF.dxfText With {.X = 476000}})
        doc.mtextsList.AddRange({New DXF.dxfMtext With {.X = 476000, .Y = 4206000, .Text = "in"}, New DXF.dxfMtext With {.Y = 4206000}})

        Assert.True(DXF.checkEgsa(doc, 0, 0))
        Assert.Equal(476000.0, doc.pointsList.Single().X)
        Assert.Equal(4206100.0, doc.linesList.Single().Y2)
        Assert.Equal(3, doc.polylinesList.Single().Vertices.Count)
        Assert.Equal(4206000.0, doc.lwpolylinesList.Single().Vertices(1))
        Assert.Equal("in", doc.textsList.Single().Text)
        Assert.Equal("in", doc.mtextsList.Single().Text)
    End Sub

    ''' <summary>
    ''' KML colours are in aabbggrr order, so 1 and -1 give red, 5 gives blue, 255 white and 256
    ''' black; the sign is ignored.
    ''' </summary>
    <Theory>
    <InlineData("1", "#ff0000ff")>
    <InlineData("-1", "#ff0000ff")>
    <InlineData("5", "#ffff0000")>
    <InlineData("255", "#ffffffff")>
    <InlineData("256", "#ff000000")>
    Public Sub RgbColorReadsTheLayersColourFromTheResource(ByVal dxfColor As String, ByVal kmlColor As String)
        Dim layer As New DXF.dxfLayer With {.dxfColor = dxfColor}
        Assert.Equal(kmlColor, layer.rgbColor)
    End Sub

    <Fact>
    Public Sub KmlWriterWritesDotDecimalsAndPathsAsLonLatHeightTriples()
        Dim culture As CultureInfo = CultureInfo.CurrentCulture
        Dim kml As String = Ui.NewKmlPath()
        ' Under the comma culture the writer must still emit dots, as in 37.25 and 2.5.
        CultureInfo.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim doc As New KML.Document
            doc.SetName(kml)
            Dim folder As New KML.folder
            folder.setName("Layer")
            folder.addPlacemark(New KML.Placemark With {.lng = 23.5, .lat = 37.25, .z = 100.5})
            folder.addPath(New KML.Path With {.coordinates = New List(Of Double) From {23.5, 37.25, 1.5, 23.75, 37.5, 2}})
            doc.addFolder(folder)
            ' A path style with no colour set writes an empty color element.
            doc.addPathStyle(New KML.pathStyle With {.styleName = "Road", .lineWidth = 2.5})
            doc.addPath(New KML.Path With {.coordinates = New List(Of Double) From {23.25, 37, 3}})
            doc.save()
            Dim text As String = File.ReadAllText(kml)
            Assert.Contains("<Folder><name>Layer</name>", text)
            ' A placemark writes a single triple with no trailing space, while paths end each
            ' triple with a space.
            Assert.Contains("<coordinates>23.5,37.25,100.5</coordinates>", text)
            Assert.Contains("<coordinates>23.5,37.25,1.5 23.75,37.5,2 </coordinates>", text)
            Assert.Contains("<Style id=""Road""><LineStyle><color></color><width>2.5</width>", text)
            ' A path added to the document itself, outside any folder, is written in the same
            ' lon,lat,height form.
            Assert.Contains("<coordinates>23.25,37,3 </coordinates>", text)
        Finally
            CultureInfo.CurrentCulture = culture
            File.Delete(kml)
        End Try
    End Sub

End Class
