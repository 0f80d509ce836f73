' Builds a map document in memory and writes it to a text file. A caller creates a Document, gives
' it a file path with SetName, adds Placemark, Path, style and folder objects, and then calls
' save. save writes fixed opening text, then each collection turned into text by the private
' KmlWriter, then fixed closing text. Each KmlWriter function turns one object into one
' self-contained string. FormatFolder reuses the other formatters, so a folder's content is nested
' in the same group order the document uses, and every number passes through ToKmlNumber so the
' current culture does not change the decimal separator in the output.
Imports System.IO

''' <summary>
''' Acts as a container for the nested types; ToKmlNumber is the only method the outer class
''' declares itself, and it is shared by every formatter.
''' </summary>
Public Class KML


    ''' <summary>
    ''' Collects the items of one output file. Nothing is written until save is called, and each
    ''' list keeps insertion order, which becomes the order of items within that group in the file.
    ''' </summary>
    Public Class Document

        ''' <summary>
        ''' Serves both as the path the StreamWriter opens and, through GetFileName, as text placed
        ''' in the header. It stays Nothing until SetName is called, and StreamWriter rejects a null
        ''' path, so SetName must come before save.
        ''' </summary>
        Private myDocumentName As String
        Private myPlacemarks As List(Of Placemark)
        Private myPaths As List(Of Path)
        Private myPlacemarkStyles As List(Of placemarkStyle)
        Private myPathStyles As List(Of pathStyle)
        Private myFolders As List(Of folder)


        ''' <summary>
        ''' All five lists are created here so save can read their Count without null checks; an
        ''' empty list only means that group adds nothing to the file.
        ''' </summary>
        Public Sub New()
            myPlacemarks = New List(Of Placemark)
            myPaths = New List(Of Path)
            myPlacemarkStyles = New List(Of placemarkStyle)
            myPathStyles = New List(Of pathStyle)
            myFolders = New List(Of folder)
        End Sub

        Public Sub SetName(ByVal name As String)
            myDocumentName = name
        End Sub

        ''' <summary>
        ''' Stores the reference rather than a copy, so changes made to the placemark after adding
        ''' it but before save still reach the file.
        ''' </summary>
        Public Sub addPlacemark(ByVal myPlacemark As Placemark)
            myPlacemarks.Add(myPlacemark)
        End Sub

        Public Sub addPath(ByVal myPath As Path)
            myPaths.Add(myPath)
        End Sub

        Public Sub addPlacemarkStyle(ByVal myPlacemarkStyle As placemarkStyle)
            myPlacemarkStyles.Add(myPlacemarkStyle)
        End Sub
        Public Sub addPathStyle(ByVal myPathStyle As pathStyle)
            myPathStyles.Add(myPathStyle)
        End Sub

        ''' <summary>
        ''' Folders are written after all top-level items, whatever order the add calls were made
        ''' in.
        ''' </summary>
        Public Sub addFolder(ByVal myFolder As folder)
            myFolders.Add(myFolder)
        End Sub

        ''' <summary>
        ''' Writes the fixed header lines, then placemark styles, path styles, placemarks, paths and
        ''' folders, then the fixed closing lines. Each formatter returns one complete element, so
        ''' the fixed lines before and after the loops must stay paired.
        ''' </summary>
        Public Sub save()

#If Config = "Debug" Then
            Debug.Print("KML.Document.save")
#End If

            Dim myKMLwriter As StreamWriter
            ' The False argument means an existing file at this path is truncated and overwritten,
            ' never appended to.
            myKMLwriter = New StreamWriter(myDocumentName, False)
            ' With AutoFlush every Write goes straight to the file, so if a formatter throws
            ' partway through, what was written before it stays on disk as a partial file.
            myKMLwriter.AutoFlush = True
            ' The writer is created before Try, so a failing constructor (bad path, no access)
            ' throws before Finally could try to close a writer that does not exist.
            Try

            ' Fixed opening lines. Together with the two closing lines after the loops they must
            ' stay paired, because every formatted item is written between them.
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H3F) + Chr(&H78) + Chr(&H6D) + Chr(&H6C) + Chr(&H20) + Chr(&H76) + Chr(&H65) + Chr(&H72) + Chr(&H73) + Chr(&H69) + Chr(&H6F) + Chr(&H6E) + Chr(&H3D) + Chr(&H22) + Chr(&H31) + Chr(&H2E) + Chr(&H30) + Chr(&H22) + Chr(&H20) + Chr(&H65) + Chr(&H6E) + Chr(&H63) + Chr(&H6F) + Chr(&H64) + Chr(&H69) + Chr(&H6E) + Chr(&H67) + Chr(&H3D) + Chr(&H22) + Chr(&H55) + Chr(&H54) + Chr(&H46) + Chr(&H2D) + Chr(&H38) + Chr(&H22) + Chr(&H3F) + Chr(&H3E))

            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H6B) + Chr(&H6D) + Chr(&H6C) + Chr(&H20) + Chr(&H78) + Chr(&H6D) + Chr(&H6C) + Chr(&H6E) + Chr(&H73) + Chr(&H3D) + Chr(&H22) + Chr(&H68) + Chr(&H74) + Chr(&H74) + Chr(&H70) + Chr(&H3A) + Chr(&H2F) + Chr(&H2F) + Chr(&H77) + Chr(&H77) + Chr(&H77) + Chr(&H2E) + Chr(&H6F) + Chr(&H70) + Chr(&H65) + Chr(&H6E) + Chr(&H67) + Chr(&H69) + Chr(&H73) + Chr(&H2E) + Chr(&H6E) + Chr(&H65) + Chr(&H74) + Chr(&H2F) + Chr(&H6B) + Chr(&H6D) + Chr(&H6C) + Chr(&H2F) + Chr(&H32) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H2F) + Chr(&H30) + Chr(&H37) + Chr(&H2F) + Chr(&H6B) + Chr(&H6D) + Chr(&H6C) + Chr(&H22) + Chr(&H3E))

            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H44) + Chr(&H6F) + Chr(&H63) + Chr(&H75) + Chr(&H6D) + Chr(&H65) + Chr(&H6E) + Chr(&H74) + Chr(&H3E))
            ' Only the file-name part of myDocumentName is embedded, so a directory path passed to
            ' SetName does not appear inside the output; the name is inserted unchanged.
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H6E) + Chr(&H61) + Chr(&H6D) + Chr(&H65) + Chr(&H3E) + System.IO.Path.GetFileName(myDocumentName) + Chr(&H3C) + Chr(&H2F) + Chr(&H6E) + Chr(&H61) + Chr(&H6D) + Chr(&H65) + Chr(&H3E))
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H6F) + Chr(&H70) + Chr(&H65) + Chr(&H6E) + Chr(&H3E) + Chr(&H31) + Chr(&H3C) + Chr(&H2F) + Chr(&H6F) + Chr(&H70) + Chr(&H65) + Chr(&H6E) + Chr(&H3E))
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H64) + Chr(&H65) + Chr(&H73) + Chr(&H63) + Chr(&H72) + Chr(&H69) + Chr(&H70) + Chr(&H74) + Chr(&H69) + Chr(&H6F) + Chr(&H6E) + Chr(&H3E) + Chr(&H41) + Chr(&H6E) + Chr(&H20) + Chr(&H45) + Chr(&H47) + Chr(&H53) + Chr(&H41) + Chr(&H39) + Chr(&H37) + Chr(&H20) + Chr(&H47) + Chr(&H50) + Chr(&H53) + Chr(&H20) + Chr(&H6C) + Chr(&H6F) + Chr(&H67) + Chr(&H20) + Chr(&H66) + Chr(&H69) + Chr(&H6C) + Chr(&H65) + Chr(&H20) + Chr(&H66) + Chr(&H6F) + Chr(&H72) + Chr(&H6D) + Chr(&H61) + Chr(&H74) + Chr(&H74) + Chr(&H65) + Chr(&H64) + Chr(&H20) + Chr(&H61) + Chr(&H6E) + Chr(&H64) + Chr(&H20) + Chr(&H77) + Chr(&H72) + Chr(&H69) + Chr(&H74) + Chr(&H74) + Chr(&H65) + Chr(&H6E) + Chr(&H20) + Chr(&H69) + Chr(&H6E) + Chr(&H74) + Chr(&H6F) + Chr(&H20) + Chr(&H67) + Chr(&H6F) + Chr(&H6F) + Chr(&H67) + Chr(&H6C) + Chr(&H65) + Chr(&H20) + Chr(&H45) + Chr(&H61) + Chr(&H72) + Chr(&H74) + Chr(&H68) + Chr(&H20) + Chr(&H6B) + Chr(&H6D) + Chr(&H6C) + Chr(&H20) + Chr(&H66) + Chr(&H69) + Chr(&H6C) + Chr(&H65) + Chr(&H3C) + Chr(&H2F) + Chr(&H64) + Chr(&H65) + Chr(&H73) + Chr(&H63) + Chr(&H72) + Chr(&H69) + Chr(&H70) + Chr(&H74) + Chr(&H69) + Chr(&H6F) + Chr(&H6E) + Chr(&H3E))

            ' These five lines are fixed text and do not depend on the document's contents.
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H4C) + Chr(&H6F) + Chr(&H6F) + Chr(&H6B) + Chr(&H41) + Chr(&H74) + Chr(&H3E))
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H67) + Chr(&H78) + Chr(&H3A) + Chr(&H76) + Chr(&H69) + Chr(&H65) + Chr(&H77) + Chr(&H2D) + Chr(&H63) + Chr(&H65) + Chr(&H6E) + Chr(&H74) + Chr(&H65) + Chr(&H72) + Chr(&H3E) + Chr(&H36) + Chr(&H32) + Chr(&H32) + Chr(&H32) + Chr(&H38) + Chr(&H37) + Chr(&H37) + Chr(&H2E) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H3C) + Chr(&H2F) + Chr(&H67) + Chr(&H78) + Chr(&H3A) + Chr(&H76) + Chr(&H69) + Chr(&H65) + Chr(&H77) + Chr(&H2D) + Chr(&H63) + Chr(&H65) + Chr(&H6E) + Chr(&H74) + Chr(&H65) + Chr(&H72) + Chr(&H3E))
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H67) + Chr(&H78) + Chr(&H3A) + Chr(&H76) + Chr(&H69) + Chr(&H65) + Chr(&H77) + Chr(&H2D) + Chr(&H6E) + Chr(&H6F) + Chr(&H72) + Chr(&H74) + Chr(&H68) + Chr(&H3E) + Chr(&H39) + Chr(&H30) + Chr(&H2E) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H30) + Chr(&H3C) + Chr(&H2F) + Chr(&H67) + Chr(&H78) + Chr(&H3A) + Chr(&H76) + Chr(&H69) + Chr(&H65) + Chr(&H77) + Chr(&H2D) + Chr(&H6E) + Chr(&H6F) + Chr(&H72) + Chr(&H74) + Chr(&H68) + Chr(&H3E))
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H67) + Chr(&H78) + Chr(&H3A) + Chr(&H76) + Chr(&H69) + Chr(&H65) + Chr(&H77) + Chr(&H2D) + Chr(&H65) + Chr(&H78) + Chr(&H70) + Chr(&H61) + Chr(&H6E) + Chr(&H73) + Chr(&H65) + Chr(&H3E) + Chr(&H45) + Chr(&H53) + Chr(&H52) + Chr(&H49) + Chr(&H2D) + Chr(&H4E) + Chr(&H4F) + Chr(&H53) + Chr(&H51) + Chr(&H4C) + Chr(&H3C) + Chr(&H2F) + Chr(&H67) + Chr(&H78) + Chr(&H3A) + Chr(&H76) + Chr(&H69) + Chr(&H65) + Chr(&H77) + Chr(&H2D) + Chr(&H65) + Chr(&H78) + Chr(&H70) + Chr(&H61) + Chr(&H6E) + Chr(&H73) + Chr(&H65) + Chr(&H3E))
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H2F) + Chr(&H4C) + Chr(&H6F) + Chr(&H6F) + Chr(&H6B) + Chr(&H41) + Chr(&H74) + Chr(&H3E))

            ' Styles are written before the items that name them. Each group is optional and
            ' produces nothing when its list is empty.
            If (myPlacemarkStyles.Count > 0) Then
                Dim j As Integer
                For j = 0 To myPlacemarkStyles.Count - 1
                    ' A new formatter is made per item; KmlWriter has no fields, so each call
                    ' depends only on its argument.
                    Dim myKMLencoder As New KmlWriter
                    ' Write adds no line break, so consecutive items follow each other directly on
                    ' the same output line.
                    myKMLwriter.Write(myKMLencoder.FormatPlacemarkStyle(myPlacemarkStyles(j)))
                Next
            End If

            If (myPathStyles.Count > 0) Then
                For Each myPathStyle As pathStyle In myPathStyles
                    Dim myKMLencoder As New KmlWriter
                    myKMLwriter.Write(myKMLencoder.FormatPathStyle(myPathStyle))
                Next
            End If


            If (myPlacemarks.Count > 0) Then
                Dim k As Integer
                For k = 0 To myPlacemarks.Count - 1
                    Dim myKMLencoder As New KmlWriter
                    myKMLwriter.Write(myKMLencoder.FormatPlacemark(myPlacemarks(k)))
                Next
            End If

            If (myPaths.Count > 0) Then
                For Each myPath As Path In myPaths
                    Dim myKMLencoder As New KmlWriter
                    myKMLwriter.Write(myKMLencoder.FormatPath(myPath))
                Next
            End If


            ' Each folder comes back from FormatFolder as one string holding all of its nested
            ' content.
            If (myFolders.Count > 0) Then
                For Each myFolder As folder In myFolders
                    Dim myKMLencoder As New KmlWriter
                    myKMLwriter.Write(myKMLencoder.FormatFolder(myFolder))
                Next
            End If

            ' Closing lines matching the opening ones written before the loops.
            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H2F) + Chr(&H44) + Chr(&H6F) + Chr(&H63) + Chr(&H75) + Chr(&H6D) + Chr(&H65) + Chr(&H6E) + Chr(&H74) + Chr(&H3E))

            myKMLwriter.WriteLine(Chr(&H3C) + Chr(&H2F) + Chr(&H6B) + Chr(&H6D) + Chr(&H6C) + Chr(&H3E))

            Finally
            ' Runs even when a formatter throws, so the file handle is released in every case;
            ' Dispose after Close has nothing more to release.
            myKMLwriter.Close()
            myKMLwriter.Dispose()
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Formatter private to KML. Each function builds one element by string concatenation and
    ''' returns it without writing anything, which leaves output to Document.save, or to
    ''' FormatFolder for nested content.
    ''' </summary>
    Private Class KmlWriter

        ''' <summary>
        ''' Produces one placemark: opening text, name, an optional description, the style
        ''' reference, and a nested block with altitudeMode and coordinates, each closed in reverse
        ''' order. String fields are inserted exactly as given.
        ''' </summary>
        Public Function FormatPlacemark(ByVal e As Placemark) As String
            Dim g As String
            g = Chr(&H3C) + Chr(&H50) + Chr(&H6C) + Chr(&H61) + Chr(&H63) + Chr(&H65) + Chr(&H6D) + Chr(&H61) + Chr(&H72) + Chr(&H6B) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H6E) + Chr(&H61) + Chr(&H6D) + Chr(&H65) + Chr(&H3E) + e.name + Chr(&H3C) + Chr(&H2F) + Chr(&H6E) + Chr(&H61) + Chr(&H6D) + Chr(&H65) + Chr(&H3E)

            ' In VB a Nothing string compares equal to an empty string, so both Nothing and empty
            ' text skip the description block.
            If e.description <> "" Then
                g += Chr(&H3C) + Chr(&H64) + Chr(&H65) + Chr(&H73) + Chr(&H63) + Chr(&H72) + Chr(&H69) + Chr(&H70) + Chr(&H74) + Chr(&H69) + Chr(&H6F) + Chr(&H6E) + Chr(&H3E) + e.description + Chr(&H3C) + Chr(&H2F) + Chr(&H64) + Chr(&H65) + Chr(&H73) + Chr(&H63) + Chr(&H72) + Chr(&H69) + Chr(&H70) + Chr(&H74) + Chr(&H69) + Chr(&H6F) + Chr(&H6E) + Chr(&H3E)
            End If

            ' styleName links this item to a style that has the same styleName; it is written
            ' unchanged.
            g += Chr(&H3C) + Chr(&H73) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H55) + Chr(&H72) + Chr(&H6C) + Chr(&H3E) + e.styleName + Chr(&H3C) + Chr(&H2F) + Chr(&H73) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H55) + Chr(&H72) + Chr(&H6C) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H50) + Chr(&H6F) + Chr(&H69) + Chr(&H6E) + Chr(&H74) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H61) + Chr(&H6C) + Chr(&H74) + Chr(&H69) + Chr(&H74) + Chr(&H75) + Chr(&H64) + Chr(&H65) + Chr(&H4D) + Chr(&H6F) + Chr(&H64) + Chr(&H65) + Chr(&H3E) + e.altitudeMode + Chr(&H3C) + Chr(&H2F) + Chr(&H61) + Chr(&H6C) + Chr(&H74) + Chr(&H69) + Chr(&H74) + Chr(&H75) + Chr(&H64) + Chr(&H65) + Chr(&H4D) + Chr(&H6F) + Chr(&H64) + Chr(&H65) + Chr(&H3E)


            ' The order is lng, then lat, then z, each through ToKmlNumber and joined by a fixed
            ' separator character. For example, lng 10.5, lat 51.25 and z 0 yield 10.5, 51.25 and
            ' 0 in that order.
            g += Chr(&H3C) + Chr(&H63) + Chr(&H6F) + Chr(&H6F) + Chr(&H72) + Chr(&H64) + Chr(&H69) + Chr(&H6E) + Chr(&H61) + Chr(&H74) + Chr(&H65) + Chr(&H73) + Chr(&H3E) + KML.ToKmlNumber(e.lng) + Chr(&H2C) + KML.ToKmlNumber(e.lat) + Chr(&H2C) + KML.ToKmlNumber(e.z) + Chr(&H3C) + Chr(&H2F) + Chr(&H63) + Chr(&H6F) + Chr(&H6F) + Chr(&H72) + Chr(&H64) + Chr(&H69) + Chr(&H6E) + Chr(&H61) + Chr(&H74) + Chr(&H65) + Chr(&H73) + Chr(&H3E)


            g += Chr(&H3C) + Chr(&H2F) + Chr(&H50) + Chr(&H6F) + Chr(&H69) + Chr(&H6E) + Chr(&H74) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H2F) + Chr(&H50) + Chr(&H6C) + Chr(&H61) + Chr(&H63) + Chr(&H65) + Chr(&H6D) + Chr(&H61) + Chr(&H72) + Chr(&H6B) + Chr(&H3E)

            Return g

        End Function

        ''' <summary>
        ''' Produces one line item with the same opening, name and style reference as a placemark,
        ''' then tessellate, altitudeMode and every coordinate triple inside a single coordinates
        ''' block.
        ''' </summary>
        Public Function FormatPath(ByVal e As Path) As String
            Dim g As String
            g = Chr(&H3C) + Chr(&H50) + Chr(&H6C) + Chr(&H61) + Chr(&H63) + Chr(&H65) + Chr(&H6D) + Chr(&H61) + Chr(&H72) + Chr(&H6B) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H6E) + Chr(&H61) + Chr(&H6D) + Chr(&H65) + Chr(&H3E) + e.name + Chr(&H3C) + Chr(&H2F) + Chr(&H6E) + Chr(&H61) + Chr(&H6D) + Chr(&H65) + Chr(&H3E)

            g += Chr(&H3C) + Chr(&H73) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H55) + Chr(&H72) + Chr(&H6C) + Chr(&H3E) + e.styleName + Chr(&H3C) + Chr(&H2F) + Chr(&H73) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H55) + Chr(&H72) + Chr(&H6C) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H4C) + Chr(&H69) + Chr(&H6E) + Chr(&H65) + Chr(&H53) + Chr(&H74) + Chr(&H72) + Chr(&H69) + Chr(&H6E) + Chr(&H67) + Chr(&H3E) 'line string 
            ' tessellate is a String field and is inserted verbatim, with no conversion or
            ' checking.
            g += Chr(&H3C) + Chr(&H74) + Chr(&H65) + Chr(&H73) + Chr(&H73) + Chr(&H65) + Chr(&H6C) + Chr(&H6C) + Chr(&H61) + Chr(&H74) + Chr(&H65) + Chr(&H3E) + e.tessellate + Chr(&H3C) + Chr(&H2F) + Chr(&H74) + Chr(&H65) + Chr(&H73) + Chr(&H73) + Chr(&H65) + Chr(&H6C) + Chr(&H6C) + Chr(&H61) + Chr(&H74) + Chr(&H65) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H61) + Chr(&H6C) + Chr(&H74) + Chr(&H69) + Chr(&H74) + Chr(&H75) + Chr(&H64) + Chr(&H65) + Chr(&H4D) + Chr(&H6F) + Chr(&H64) + Chr(&H65) + Chr(&H3E) + e.altitudeMode + Chr(&H3C) + Chr(&H2F) + Chr(&H61) + Chr(&H6C) + Chr(&H74) + Chr(&H69) + Chr(&H74) + Chr(&H75) + Chr(&H64) + Chr(&H65) + Chr(&H4D) + Chr(&H6F) + Chr(&H64) + Chr(&H65) + Chr(&H3E)

            g += Chr(&H3C) + Chr(&H63) + Chr(&H6F) + Chr(&H6F) + Chr(&H72) + Chr(&H64) + Chr(&H69) + Chr(&H6E) + Chr(&H61) + Chr(&H74) + Chr(&H65) + Chr(&H73) + Chr(&H3E)


            ' coordinates is a flat list read in steps of three as longitude, latitude and height.
            ' Its Count must be a multiple of three, because one or two leftover values make
            ' coordinates(i + 1) or coordinates(i + 2) throw. Example: six values 1 to 6 run the
            ' loop at i = 0 and i = 3, giving two triples. An empty list leaves the block empty,
            ' and a list that is still Nothing throws on Count.
            For i = 0 To e.coordinates.Count - 1 Step 3
                Dim [long] As String = KML.ToKmlNumber(e.coordinates(i))
                Dim lat As String = KML.ToKmlNumber(e.coordinates(i + 1))
                Dim height As String = KML.ToKmlNumber(e.coordinates(i + 2))
                ' Every triple, including the last, is followed by a fixed trailing character
                ' before the closing text.
                g += [long] + Chr(&H2C) + lat + Chr(&H2C) + height + Chr(&H20)
            Next


            g += Chr(&H3C) + Chr(&H2F) + Chr(&H63) + Chr(&H6F) + Chr(&H6F) + Chr(&H72) + Chr(&H64) + Chr(&H69) + Chr(&H6E) + Chr(&H61) + Chr(&H74) + Chr(&H65) + Chr(&H73) + Chr(&H3E)

            g += Chr(&H3C) + Chr(&H2F) + Chr(&H4C) + Chr(&H69) + Chr(&H6E) + Chr(&H65) + Chr(&H53) + Chr(&H74) + Chr(&H72) + Chr(&H69) + Chr(&H6E) + Chr(&H67) + Chr(&H3E) 'line string 
            g += Chr(&H3C) + Chr(&H2F) + Chr(&H50) + Chr(&H6C) + Chr(&H61) + Chr(&H63) + Chr(&H65) + Chr(&H6D) + Chr(&H61) + Chr(&H72) + Chr(&H6B) + Chr(&H3E)

            Return g
        End Function
        ''' <summary>
        ''' Produces one placemark style. iconScale and iconPath go in one nested block, and color
        ''' and textHeight go in a second one.
        ''' </summary>
        Public Function FormatPlacemarkStyle(ByVal e As placemarkStyle) As String
            Dim g As String
            ' styleName is embedded in the opening text; placemarks and paths carry the same
            ' string in their styleName to refer to it.
            g = Chr(&H3C) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H20) + Chr(&H69) + Chr(&H64) + Chr(&H3D) + Chr(&H22) + e.styleName + Chr(&H22) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H49) + Chr(&H63) + Chr(&H6F) + Chr(&H6E) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H73) + Chr(&H63) + Chr(&H61) + Chr(&H6C) + Chr(&H65) + Chr(&H3E) + KML.ToKmlNumber(e.iconScale) + Chr(&H3C) + Chr(&H2F) + Chr(&H73) + Chr(&H63) + Chr(&H61) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H49) + Chr(&H63) + Chr(&H6F) + Chr(&H6E) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H68) + Chr(&H72) + Chr(&H65) + Chr(&H66) + Chr(&H3E) + e.iconPath + Chr(&H3C) + Chr(&H2F) + Chr(&H68) + Chr(&H72) + Chr(&H65) + Chr(&H66) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H2F) + Chr(&H49) + Chr(&H63) + Chr(&H6F) + Chr(&H6E) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H2F) + Chr(&H49) + Chr(&H63) + Chr(&H6F) + Chr(&H6E) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H4C) + Chr(&H61) + Chr(&H62) + Chr(&H65) + Chr(&H6C) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)
            ' color is a string written unchanged; nothing here validates its format.
            g += Chr(&H3C) + Chr(&H63) + Chr(&H6F) + Chr(&H6C) + Chr(&H6F) + Chr(&H72) + Chr(&H3E) + e.color + Chr(&H3C) + Chr(&H2F) + Chr(&H63) + Chr(&H6F) + Chr(&H6C) + Chr(&H6F) + Chr(&H72) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H73) + Chr(&H63) + Chr(&H61) + Chr(&H6C) + Chr(&H65) + Chr(&H3E) + KML.ToKmlNumber(e.textHeight) + Chr(&H3C) + Chr(&H2F) + Chr(&H73) + Chr(&H63) + Chr(&H61) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H2F) + Chr(&H4C) + Chr(&H61) + Chr(&H62) + Chr(&H65) + Chr(&H6C) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H2F) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)

            Return g
        End Function

        ''' <summary>
        ''' Same opening as a placemark style, with a single nested block holding color and
        ''' lineWidth. lineWidth goes through ToKmlNumber, so a value such as 2.5 keeps its
        ''' fractional part in the same form under any culture.
        ''' </summary>
        Public Function FormatPathStyle(ByVal e As pathStyle) As String
            Dim g As String
            g = Chr(&H3C) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H20) + Chr(&H69) + Chr(&H64) + Chr(&H3D) + Chr(&H22) + e.styleName + Chr(&H22) + Chr(&H3E)

            g += Chr(&H3C) + Chr(&H4C) + Chr(&H69) + Chr(&H6E) + Chr(&H65) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H63) + Chr(&H6F) + Chr(&H6C) + Chr(&H6F) + Chr(&H72) + Chr(&H3E) + e.color + Chr(&H3C) + Chr(&H2F) + Chr(&H63) + Chr(&H6F) + Chr(&H6C) + Chr(&H6F) + Chr(&H72) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H77) + Chr(&H69) + Chr(&H64) + Chr(&H74) + Chr(&H68) + Chr(&H3E) + KML.ToKmlNumber(e.lineWidth) + Chr(&H3C) + Chr(&H2F) + Chr(&H77) + Chr(&H69) + Chr(&H64) + Chr(&H74) + Chr(&H68) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H2F) + Chr(&H4C) + Chr(&H69) + Chr(&H6E) + Chr(&H65) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H2F) + Chr(&H53) + Chr(&H74) + Chr(&H79) + Chr(&H6C) + Chr(&H65) + Chr(&H3E)

            Return g
        End Function

        ''' <summary>
        ''' Wraps one folder's styles, placemarks and paths in fixed opening and closing text and
        ''' returns the whole as one string. Folders cannot nest, because folder holds no list of
        ''' folders.
        ''' </summary>
        Public Function FormatFolder(ByVal e As folder) As String
            ' Starts empty rather than Nothing, because every later step appends with +=.
            Dim g As String = ""
            Dim myPlacemarks As List(Of Placemark)
            Dim myPaths As List(Of Path)
            Dim myPlacemarkStyles As List(Of placemarkStyle)
            Dim myPathStyles As List(Of pathStyle)
            ' The properties return the folder's own lists, not copies; here they are only read.
            myPlacemarks = e.getMyPlacemarks
            myPaths = e.getMyPaths
            myPlacemarkStyles = e.getMyPlacemarkStyles()
            myPathStyles = e.getMyPathStyles

            g += Chr(&H3C) + Chr(&H46) + Chr(&H6F) + Chr(&H6C) + Chr(&H64) + Chr(&H65) + Chr(&H72) + Chr(&H3E)
            g += Chr(&H3C) + Chr(&H6E) + Chr(&H61) + Chr(&H6D) + Chr(&H65) + Chr(&H3E) + e.getName + Chr(&H3C) + Chr(&H2F) + Chr(&H6E) + Chr(&H61) + Chr(&H6D) + Chr(&H65) + Chr(&H3E)

            ' Same group order as Document.save: placemark styles, path styles, placemarks, paths.
            ' An empty folder therefore yields only its name between the opening and closing text.
            If myPlacemarkStyles.Count > 0 Then
                Dim j As Integer
                For j = 0 To myPlacemarkStyles.Count - 1
                    Dim myKMLencoder As New KmlWriter
                    g += myKMLencoder.FormatPlacemarkStyle(myPlacemarkStyles(j))
                Next
            End If

            If myPathStyles.Count > 0 Then
                Dim h As Integer
                For h = 0 To myPathStyles.Count - 1
                    Dim myKMLencoder As New KmlWriter
                    g += myKMLencoder.FormatPathStyle(myPathStyles(h))
                Next
            End If

            If myPlacemarks.Count > 0 Then
                Dim k As Integer
                For k = 0 To myPlacemarks.Count - 1
                    Dim myKMLencoder As New KmlWriter
                    g += myKMLencoder.FormatPlacemark(myPlacemarks(k))
                Next
            End If

            If myPaths.Count > 0 Then
                Dim l As Integer
                For l = 0 To myPaths.Count - 1
                    Dim myKMLencoder As New KmlWriter
                    g += myKMLencoder.FormatPath(myPaths(l))
                Next
            End If

            g += Chr(&H3C) + Chr(&H2F) + Chr(&H46) + Chr(&H6F) + Chr(&H6C) + Chr(&H64) + Chr(&H65) + Chr(&H72) + Chr(&H3E)
            Return g

        End Function
    End Class

    ''' <summary>
    ''' Holds one folder's content. The lists are created with the fields, so a new folder is usable
    ''' at once, and its name defaults to empty text.
    ''' </summary>
    Public Class folder
        Private myName As String = ""
        Private myPlacemarks As New List(Of Placemark)
        Private myPaths As New List(Of Path)
        Private myPlacemarkStyles As New List(Of placemarkStyle)
        Private myPathStyles As New List(Of pathStyle)

        ''' <summary>
        ''' Returns the live list, so callers can add to or clear it directly without going through
        ''' addPlacemark.
        ''' </summary>
        ReadOnly Property getMyPlacemarks() As List(Of Placemark)
            Get
                Return myPlacemarks
            End Get
        End Property

        ReadOnly Property getMyPaths() As List(Of Path)
            Get
                Return myPaths
            End Get
        End Property

        ReadOnly Property getMyPlacemarkStyles() As List(Of placemarkStyle)
            Get
                Return myPlacemarkStyles
            End Get
        End Property

        ReadOnly Property getMyPathStyles() As List(Of pathStyle)
            Get
                Return myPathStyles
            End Get
        End Property

        ''' <summary>
        ''' Never Nothing unless setName is given Nothing, because myName starts as empty text.
        ''' </summary>
        ReadOnly Property getName() As String
            Get
                Return myName
            End Get
        End Property

        Public Sub setName(ByVal name As String)
            myName = name
        End Sub

        Public Sub addPlacemark(ByVal myPlacemark As Placemark)
            myPlacemarks.Add(myPlacemark)
        End Sub

        Public Sub addPath(ByVal myPath As Path)
            myPaths.Add(myPath)
        End Sub

        Public Sub addPlacemarkStyle(ByVal myPlacemarkStyle As placemarkStyle)
            myPlacemarkStyles.Add(myPlacemarkStyle)
        End Sub
        Public Sub addPathStyle(ByVal myPathStyle As pathStyle)
            myPathStyles.Add(myPathStyle)
        End Sub

    End Class

    ''' <summary>
    ''' Plain data for one point. lat, lng and z are formatted with ToKmlNumber; the text fields
    ''' stay Nothing until set, and a Nothing field concatenates as empty text.
    ''' </summary>
    Public Class Placemark
        Public lat As Double
        Public lng As Double
        Public z As Double
        Public styleName As String
        Public name As String
        Public altitudeMode As String
        Public description As String

    End Class

    ''' <summary>
    ''' coordinates is not created by this class; a caller must assign a list whose values come in
    ''' groups of three before FormatPath runs.
    ''' </summary>
    Public Class Path

        Public name As String
        Public coordinates As List(Of Double)
        Public tessellate As String
        Public description As String
        Public styleName As String
        Public altitudeMode As String

    End Class

    ''' <summary>
    ''' iconScale and textHeight are numeric and go through ToKmlNumber; the string fields are
    ''' written as given.
    ''' </summary>
    Public Class placemarkStyle
        Public styleName As String
        Public color As String
        Public iconScale As Double
        Public iconPath As String
        Public textHeight As Double
    End Class

    ''' <summary>
    ''' Read only by FormatPathStyle; lineWidth is the only numeric field.
    ''' </summary>
    Public Class pathStyle
        Public styleName As String
        Public color As String
        Public lineWidth As Double

    End Class

    ''' <summary>
    ''' Formats with the default Double ToString, then replaces the current culture's decimal
    ''' separator with a fixed character, so the output does not depend on regional settings.
    ''' Example: where the culture's separator is a comma, 3.75 first prints with a comma, which is
    ''' then swapped for the fixed character.
    ''' </summary>
    Private Shared Function ToKmlNumber(ByVal e As Double) As String
        Dim j As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' When the culture already uses the fixed character, the default string is returned
        ' unchanged and the Replace is skipped.
        If j = Chr(&H2E) Then
            ToKmlNumber = e.ToString
            Exit Function
        End If
        Dim h As String = e.ToString
        ' Only the decimal separator is replaced; other culture-specific characters that ToString
        ' emits are left as they are.
        ToKmlNumber = h.Replace(j, Chr(&H2E))
    End Function
End Class
