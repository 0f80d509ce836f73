''' <summary>
''' Drives the point-file conversion. A temporary semicolon-separated file of name, easting,
''' northing and height is written, and its path is set on the form by reflection. Button6 then runs
''' the conversion on the test's thread, so its message box has already been recorded when
''' PerformClick returns. A file that fails must leave Button6 enabled, write no KML and release the
''' point file. KmlPoint is checked on its own for its filtering by layer.
''' </summary>
Public Class PointFileTests

    ''' <summary>Form1 loaded, with a point file and a new KML file chosen as Button4 and Button2 set them.</summary>
    Private Shared Function FormWithFiles(ByVal lines As String, ByVal kml As String) As Form1
        Dim points As String = Path.GetTempFileName()
        File.WriteAllText(points, lines)
        Dim form As Form1 = Ui.Start()
        Ui.SetField(form, "_coordinatesFilePath", points)
        form.TextBox4.Text = points
        Ui.SetField(form, "_documentName", kml)
        form.TextBox3.Text = kml
        form.Button6.Enabled = True
        form.TextBox5.Text = ";"
        form.RadioButton13.Checked = True
        Return form
    End Function

    <Fact>
    Public Sub ConvertsEachPointOfTheFileIntoAPlacemark()
        Dim kml As String = Ui.NewKmlPath()
        ' The empty line between the two points must be skipped and not read as a point.
        Dim form As Form1 = FormWithFiles("P1;476000;4206000;120" & vbLf & vbLf & "P2;476500.5;4206500.25;130" & vbLf, kml)
        Try
            ' The red-circle icon href asserted below is expected after this click.
            Ui.Raise(form.PictureBox1, "OnClick", EventArgs.Empty)
            form.Button6.PerformClick()
            ' No WaitFor is needed, because the message is already there once PerformClick
            ' returns.
            Assert.StartsWith("Operación completada|", Ui.Messages.Single())
            Assert.False(form.Button6.Enabled)
            Dim text As String = File.ReadAllText(kml)
            Assert.Contains("<href>http://maps.google.com/mapfiles/kml/paddle/red-circle.png</href>", text)
            Assert.Equal({"P1", "P2"}, Regex.Matches(text, "<Placemark><name>([^<]*)</name>").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
            Dim points = Ui.Coordinates(text)
            Ui.AssertGrid(points(0), 0, 476000, 4206000)
            Assert.Equal(120.0, points(0)(2))
            Ui.AssertGrid(points(1), 0, 476500.5, 4206500.25)
            Assert.Equal(130.0, points(1)(2))
        Finally
            form.Dispose()
            File.Delete(kml)
        End Try
    End Sub

    ''' <summary>
    ''' A line with only three fields, a non-numeric easting, and an easting of 80000 outside the
    ''' accepted range each give their own message box.
    ''' </summary>
    <Theory>
    <InlineData("P1;476000;4206000", "Error - Revisar opciones|Activada opción 2.")>
    <InlineData("P1;476000;4206000;120" & vbLf & "P2;47x6000;4206000;120", "Error|Error importanto puntos")>
    <InlineData("P1;476000;4206000;120" & vbLf & "P2;80000;4206000;120", "Error|Puntos fuera")>
    Public Sub AFileItCannotConvertIsReportedAndNoKmlIsWritten(ByVal lines As String, ByVal message As String)
        Dim kml As String = Ui.NewKmlPath()
        Dim form As Form1 = FormWithFiles(lines, kml)
        Try
            form.Button6.PerformClick()
            Assert.StartsWith(message, Ui.Messages.Single())
            Assert.True(form.Button6.Enabled)
            Assert.False(File.Exists(kml))
            ' The point file is closed again, so nothing else is kept from opening it.
            File.Open(form.TextBox4.Text, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub KmlPointWritesThePlacemarksOfTheAskedLayerOnly()
        Using form As New Form1()
            ' Each entry is lon,lat,height,layer. Only entries whose fourth field equals the asked
            ' layer become placemarks, in input order, carrying the given style URL and altitude
            ' mode and no name element.
            Dim markup As String = form.KmlPoint(New List(Of String) From {"23.5,37.9,120,Wells", "23.6,38.1,5,Roads", "23.7,38,130,Wells"}, "Wells", "#wells", "absolute")
            Assert.Equal("<Placemark><styleUrl>#wells</styleUrl><Point><altitudeMode>absolute</altitudeMode><coordinates>23.5,37.9,120</coordinates></Point></Placemark>" &
                         "<Placemark><styleUrl>#wells</styleUrl><Point><altitudeMode>absolute</altitudeMode><coordinates>23.7,38,130</coordinates></Point></Placemark>", markup)
        End Using
    End Sub

End Class
