' Reads an ASCII DXF drawing into in-memory lists of layers, points, lines, texts, multiline
' texts, polylines and lightweight polylines, and can then filter them to a coordinate window.
' Document.readFile walks the file as code/value line pairs and gathers each entity's pairs into a
' buffer. It hands that buffer to one addEsc* method, which parses numbers through my_parse_num,
' adds dx to X and dy to Y, and appends a structure to a private list. The lists are exposed by
' reference, so checkEgsa, called after readFile, rebuilds them in place, keeping only entities
' whose shifted X and Y pass IsXegsaNumber and IsYegsaNumber.
Imports System.Text

Imports System.IO

Public Class DXF
    ''' <summary>
    ''' Accepts X strictly between 80000 and 1050000; both bounds are excluded, so 80000 itself
    ''' returns False while 500000 returns True.
    ''' </summary>
    Public Shared Function IsXegsaNumber(ByVal Xegsa As Double) As Boolean
        ' Թվանշաններով X կոորդինատների ստուգում
        If (Xegsa > 80000 And Xegsa < 1050000) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Accepts Y strictly between 3760000 and 4660000; for example 4000000 passes and 3760000
    ''' fails.
    ''' </summary>
    Public Shared Function IsYegsaNumber(ByVal Yegsa As Double) As Boolean
        ' Թվանշաններով Y կոորդինատների ստուգում
        If (Yegsa > 3760000 And Yegsa < 4660000) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Filters each entity list of the document in place, keeping an entity only when every X it
    ''' carries passes IsXegsaNumber and every Y passes IsYegsaNumber. Layers are not touched. The
    ''' coordinates tested are the ones readFile has already shifted, so call this after readFile.
    ''' Survivors are collected first and then written back after Clear, because removing items from
    ''' a list while For Each walks it would throw. Kept entities stay in their original order, and
    ''' the shown code returns True in every case.
    ''' </summary>
    Public Shared Function checkEgsa(ByRef dxfFile As Document, ByVal dx As Double, ByVal dy As Double) As Boolean
        ''------##### X,Y չափասուտակ-ները ստուգում է՝ նայելով X-ը իր տիրույթի մեջ է, թե դիրույթի մեջ, իսկ Y –ը իր տիրույթի մեջ է, թե դուրս
        Dim i As Integer

        Dim pointsQueue As New List(Of dxfPoint)
        Dim linesQueue As New List(Of dxfLine)
        Dim textsQueue As New List(Of dxfText)
        Dim mtextQueue As New List(Of dxfMtext)
        Dim polylinesQueue As New List(Of dxfPolyline)
        Dim lwpolylinesQueue As New List(Of dxfLwpolyline)

        Dim point As dxfPoint
        Dim pointsFile As New List(Of dxfPoint)
        Dim line As dxfLine
        Dim linesFile As List(Of dxfLine)
        ' A point at X=500000, Y=4000000 is kept; a point at X=50000 with the same Y is dropped.
        For Each point In dxfFile.pointsList

            If IsXegsaNumber(point.X) And IsYegsaNumber(point.Y) Then
                pointsFile.Add(point)
            End If
        Next point
        dxfFile.pointsList.Clear()
        For i = 0 To pointsFile.Count - 1
            dxfFile.pointsList.Add(pointsFile(i))

        Next i
        Dim checkForFileXYline As Boolean
        linesFile = New List(Of dxfLine)
        ' A line survives only if both endpoints pass; Z values are not checked.
        For Each line In dxfFile.linesList
            checkForFileXYline = True
            If Not IsXegsaNumber(line.X1) Then
                checkForFileXYline = False
            End If
            If Not IsYegsaNumber(line.Y1) Then
                checkForFileXYline = False
            End If
            If Not IsXegsaNumber(line.X2) Then
                checkForFileXYline = False
            End If
            If Not IsYegsaNumber(line.Y2) Then
                checkForFileXYline = False
            End If
            If (checkForFileXYline = True) Then
                linesFile.Add(line)
            End If
        Next line
        dxfFile.linesList.Clear()
        For i = 0 To linesFile.Count - 1
            dxfFile.linesList.Add(linesFile(i))

        Next i
        Dim checkForFileXYpolyline As Boolean
        Dim polyline As dxfPolyline
        Dim npolyFile As List(Of dxfPolyline)
        Dim ipolyFile As Integer
        Dim polylineVertices As List(Of Double)
        npolyFile = New List(Of dxfPolyline)
        For Each polyline In dxfFile.polylinesList

            checkForFileXYpolyline = True
            polylineVertices = polyline.Vertices
            ' addEscPolyline stores POLYLINE vertices as x, y, z triples, hence Step 3 with x at
            ' ipolyFile and y at ipolyFile+1. One failing vertex drops the whole polyline, and a
            ' polyline with no vertices is kept because the flag stays True.
            For ipolyFile = 0 To polylineVertices.Count - 1 Step 3

                If Not IsXegsaNumber(polylineVertices(ipolyFile)) Then
                    checkForFileXYpolyline = False
                End If
                If Not IsYegsaNumber(polylineVertices(ipolyFile + 1)) Then
                    checkForFileXYpolyline = False
                End If
            Next ipolyFile
            If (checkForFileXYpolyline = True) Then
                npolyFile.Add(polyline)
            End If
        Next polyline
        dxfFile.polylinesList.Clear()
        For i = 0 To npolyFile.Count - 1
            dxfFile.polylinesList.Add(npolyFile(i))

        Next i
        Dim checkForFileXYlwpolyline As Boolean
        Dim lwpolyline As dxfLwpolyline
        Dim nlwpolyFile As List(Of dxfLwpolyline)
        Dim ilwpolyFile As Integer
        Dim lwpolylineVertices As List(Of Double)
        nlwpolyFile = New List(Of dxfLwpolyline)
        For Each lwpolyline In dxfFile.lwpolylinesList

            checkForFileXYlwpolyline = True
            lwpolylineVertices = lwpolyline.Vertices
            ' addEscLwpolyline stores LWPOLYLINE vertices as x, y pairs, hence Step 2 here.
            For ilwpolyFile = 0 To lwpolylineVertices.Count - 1 Step 2

                If Not IsXegsaNumber(lwpolylineVertices(ilwpolyFile)) Then
                    checkForFileXYlwpolyline = False
                End If
                If Not IsYegsaNumber(lwpolylineVertices(ilwpolyFile + 1)) Then
                    checkForFileXYlwpolyline = False
                End If
            Next ilwpolyFile
            If (checkForFileXYlwpolyline = True) Then
                nlwpolyFile.Add(lwpolyline)
            End If
        Next lwpolyline
        dxfFile.lwpolylinesList.Clear()
        For i = 0 To nlwpolyFile.Count - 1
            dxfFile.lwpolylinesList.Add(nlwpolyFile(i))

        Next i
        Dim text As dxfText
        Dim checkForFileXYtext As Boolean
        Dim ntextFile As List(Of dxfText)
        ntextFile = New List(Of dxfText)
        ' Texts and multiline texts are judged by their insertion point only.
        For Each text In dxfFile.textsList
            checkForFileXYtext = True

            If Not IsXegsaNumber(text.X) Then
                checkForFileXYtext = False
            End If

            If Not IsYegsaNumber(text.Y) Then
                checkForFileXYtext = False
            End If

            If (checkForFileXYtext = True) Then
                ntextFile.Add(text)
            End If
        Next text

        dxfFile.textsList.Clear()
        For i = 0 To ntextFile.Count - 1
            dxfFile.textsList.Add(ntextFile(i))

        Next i

        Dim mtext As dxfMtext
        Dim checkForFileXYmtext As Boolean
        Dim nmtextFile As List(Of dxfMtext)
        nmtextFile = New List(Of dxfMtext)
        For Each mtext In dxfFile.mtextsList
            checkForFileXYmtext = True

            If Not IsXegsaNumber(mtext.X) Then
                checkForFileXYmtext = False
            End If

            If Not IsYegsaNumber(mtext.Y) Then
                checkForFileXYmtext = False
            End If

            If (checkForFileXYmtext = True) Then
                nmtextFile.Add(mtext)
            End If
        Next mtext

        dxfFile.mtextsList.Clear()
        For i = 0 To nmtextFile.Count - 1
            dxfFile.mtextsList.Add(nmtextFile(i))
        Next i
        Return True
    End Function

    ''' <summary>
    ''' DXF writes numbers with '.' as the decimal mark, but CDbl follows the current culture. When
    ''' the culture uses another separator, the dot is swapped for it first; with ',' the text
    ''' "12.5" becomes "12,5" and parses as 12.5. Text that CDbl cannot read raises an exception,
    ''' which readFile passes on after closing its streams.
    ''' </summary>
    Private Shared Function my_parse_num(ByVal e As String) As Double
        Dim ds As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If ds = "." Then
            my_parse_num = CDbl(e)
            Exit Function
        End If
        my_parse_num = CDbl(e.Replace(".", ds))

    End Function
    ''' <summary>
    ''' Holds a layer's name (group 2) and color number (group 62) as filled in by addEscLayer.
    ''' </summary>
    Public Class dxfLayer
        Public name As String
        Public dxfColor As String

        Public ReadOnly Property rgbColor As String
            Get
                ' A negative color number marks a layer that is switched off, so the sign is
                ' dropped and "-7" gives 7. Numbers above 255 fall back to index 0.
                Dim index As Integer = Math.Abs(CInt(dxfColor))
                If index > 255 Then
                    index = 0
                End If
                ' The hexcolors3 resource is split on carriage returns and the entry at the color
                ' index is returned, so its entries are read in color-number order starting at 0.
                Dim dxfColors() As String = My.Resources.hexcolors3.Split(vbCr)
                Return dxfColors(index)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Owns the parsed entity lists. readFile only appends to them, so reading a second file into
    ''' the same Document adds to what is already there.
    ''' </summary>
    Public Class Document
        Private dxfLayers As New List(Of dxfLayer)
        Private dxfPoints As New List(Of dxfPoint)
        Private dxfLines As New List(Of dxfLine)
        Private dxfTexts As New List(Of dxfText)
        Private dxfMtexts As New List(Of dxfMtext)
        Private dxfPolylines As New List(Of dxfPolyline)
        Private dxfLwpolylines As New List(Of dxfLwpolyline)

        ''' <summary>
        ''' Each property returns the private list itself, not a copy, so callers such as checkEgsa
        ''' change the Document's contents directly. ReadOnly only stops the list reference from
        ''' being replaced.
        ''' </summary>
        Public ReadOnly Property lwpolylinesList As List(Of dxfLwpolyline)
            Get
                lwpolylinesList = dxfLwpolylines
            End Get
        End Property
        Public ReadOnly Property polylinesList As List(Of dxfPolyline)
            Get
                polylinesList = dxfPolylines
            End Get
        End Property
        Public ReadOnly Property mtextsList As List(Of dxfMtext)
            Get
                mtextsList = dxfMtexts
            End Get
        End Property
        Public ReadOnly Property textsList As List(Of dxfText)
            Get
                textsList = dxfTexts
            End Get
        End Property
        Public ReadOnly Property layersList As List(Of dxfLayer)
            Get
                layersList = dxfLayers
            End Get
        End Property
        Public ReadOnly Property pointsList As List(Of dxfPoint)
            Get
                pointsList = dxfPoints
            End Get
        End Property
        Public ReadOnly Property linesList As List(Of dxfLine)
            Get
                linesList = dxfLines
            End Get
        End Property

        ''' <summary>
        ''' Reads the file two lines at a time: first a group code, which is trimmed, then its
        ''' value, which is taken as is. Pairs of a recognised entity are buffered in objectsList,
        ''' starting with the "0"/type pair, so objectsList(1) names the type when the buffer is
        ''' flushed. The buffer goes to the matching addEsc* method when the next "0" group arrives
        ''' or at ENDSEC, with dx and dy passed on to shift X and Y. The streams are closed in
        ''' Finally, so a parse error still releases the file.
        ''' </summary>
        Public Sub readFile(ByVal fileName As String, ByVal dx As Double, ByVal dy As Double)
            Dim eReader As StreamReader
            Dim sectionKey As String
            Dim objectsList As New List(Of String)
            Dim fileStream As FileStream

            Dim isSectionValueReady As Boolean
            Dim dxfKey As String
            Dim dxfValue As String
            Dim addObjectInList As Boolean = False
            Dim isValuesListReady As Boolean = False
            Dim cEncd As System.Text.Encoding

            isSectionValueReady = True
            ' The encoding is found in a separate pass over the byte order mark before the real
            ' reader is opened.
            cEncd = GetFileEncoding(fileName)
            ' FileShare.ReadWrite lets the file be read even while another program holds it open
            ' for writing.
            fileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            eReader = New StreamReader(fileStream, cEncd)
            Try

            ' Peek returns -1 at the end of the stream, which ends the loop.
            Do While eReader.Peek >= 0
                dxfKey = eReader.ReadLine
                dxfKey = dxfKey.Trim

                dxfValue = eReader.ReadLine
                ' new section
                If dxfKey = "0" And dxfValue = "SECTION" Then
                    ' isSectionValueReady gates the entity flushes in the second Select below;
                    ' layer flushes ignore it.
                    isSectionValueReady = True
                End If
                'end section
                If dxfKey = "0" And dxfValue = "ENDSEC" Then
                    isSectionValueReady = False
                    ' Flushes the last buffered object of the section, since no further "0" entity
                    ' pair will end it inside this section.
                    If objectsList.Count() > 0 Then
                        sectionKey = objectsList(1)
                        Select Case sectionKey
                            Case "LAYER"
                                addEscLayer(objectsList)
                            Case "POINT"
                                addEscPoint(objectsList, dx, dy)
                            Case "LINE"
                                addEscLine(objectsList, dx, dy)
                            Case "TEXT"
                                addEscText(objectsList, dx, dy)
                            Case "MTEXT"
                                addEscMtext(objectsList, dx, dy)
                            Case "POLYLINE"
                                addEscPolyline(objectsList, dx, _
                                    dy)
                            Case "LWPOLYLINE"
                                addEscLwpolyline(objectsList, dx, _
                                    dy)
                        End Select
                        objectsList.Clear()
                    End If
                End If
                'section value
                If dxfKey = "0" Then
                    Select Case dxfValue
                        Case "LAYER"
                            addObjectInList = True
                            isValuesListReady = True
                        Case "POINT"
                            addObjectInList = True
                            isValuesListReady = True
                        Case "LINE"
                            addObjectInList = True
                            isValuesListReady = True
                        Case "TEXT"
                            addObjectInList = True
                            isValuesListReady = True
                        Case "MTEXT"
                            addObjectInList = True
                            isValuesListReady = True
                        Case "POLYLINE"
                            addObjectInList = True
                            isValuesListReady = True
                        Case "LWPOLYLINE"
                            addObjectInList = True
                            isValuesListReady = True
                        Case "VERTEX"
                        Case Else
                            addObjectInList = False
                            isValuesListReady = True
                    End Select
                End If
                ' end value

                If isValuesListReady And objectsList.Count > 0 Then
                    isValuesListReady = False
                    sectionKey = objectsList(1)

                    Select Case sectionKey
                        Case "LAYER"
                            addEscLayer(objectsList)
                        Case "POINT"
                            If (isSectionValueReady) Then addEscPoint(objectsList, dx, dy)
                        Case "LINE"
                            If (isSectionValueReady) Then addEscLine(objectsList, dx, dy)
                        Case "TEXT"
                            If (isSectionValueReady) Then addEscText(objectsList, dx, dy)
                        Case "MTEXT"
                            If (isSectionValueReady) Then addEscMtext(objectsList, dx, dy)
                        Case "POLYLINE"
                            If (isSectionValueReady) Then addEscPolyline(objectsList, dx, dy)
                        Case "LWPOLYLINE"
                            If (isSectionValueReady) Then addEscLwpolyline(objectsList, dx, dy)
                    End Select
                    objectsList.Clear()
                End If

                ' Appending clears isValuesListReady, so the pairs that follow cause no flush
                ' until the next "0" group sets it again.
                If addObjectInList Then

                    objectsList.Add(dxfKey)
                    objectsList.Add(dxfValue)
                    isValuesListReady = False
                End If

            Loop
            Finally
            eReader.Close()
            fileStream.Close()
            eReader.Dispose()
            fileStream.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' A StreamReader with default settings adjusts CurrentEncoding to any byte order mark once
        ''' it has read. Reading one character forces that detection; without a mark, the default
        ''' UTF-8 is returned. Closing the reader also closes fileStream.
        ''' </summary>
        Public Function GetFileEncoding(ByVal filePath As String) As System.Text.Encoding
            Dim fileStream As New System.IO.FileStream(filePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
            Dim reader As New IO.StreamReader(fileStream)
            reader.Read()
            Dim detected As System.Text.Encoding = reader.CurrentEncoding
            reader.Close()
            Return detected
        End Function

        ''' <summary>
        ''' Builds one LWPOLYLINE from its buffered pairs. Vertices are stored flat as x+dx, y+dy in
        ''' file order; with dx=5 and dy=-3, the pairs 10/"100" and 20/"200" give [105, 197]. Group
        ''' 70 values other than "0" and "1" leave Closed False, and the elevation from group 38 is
        ''' not shifted.
        ''' </summary>
        Private Sub addEscLwpolyline(ByVal dxfValues As List(Of String), ByVal dx As Double, ByVal dy As Double)
            Dim i As Integer
            Dim key As String
            Dim value As String
            Dim newLwpolyline As New dxfLwpolyline
            Dim dxfLwpolyLineVertexes As New List(Of Double)
            newLwpolyline.Closed = False
            For i = 0 To dxfValues.Count - 1 Step 2

                key = dxfValues(i)
                value = dxfValues(i + 1)

                Select Case key

                    Case "8"
                        newLwpolyline.layerName = value

                    Case "70"
                        value = value.Trim
                        Select Case value
                            Case "0"
                                newLwpolyline.Closed = False
                            Case "1"
                                newLwpolyline.Closed = True
                        End Select

                    Case "38"
                        newLwpolyline.Elavation = my_parse_num(value)

                    Case "10"
                        dxfLwpolyLineVertexes.Add(my_parse_num(value) + dx)

                    Case "20"
                        dxfLwpolyLineVertexes.Add(my_parse_num(value) + dy)

                End Select

            Next i
            newLwpolyline.Vertices = dxfLwpolyLineVertexes
            dxfLwpolylines.Add(newLwpolyline)
        End Sub
        ''' <summary>
        ''' dxfValues holds the POLYLINE header followed by its VERTEX pairs. Vertices start at the
        ''' first "0"/"VERTEX" pair, so the header's coordinates are skipped wherever group 66 stands.
        ''' Each vertex adds x+dx, y+dy and an unshifted z.
        ''' </summary>
        Private Sub addEscPolyline(ByVal dxfValues As List(Of String), ByVal dx As Double, ByVal dy As Double)
            Dim i As Integer
            Dim key As String
            Dim value As String
            Dim addvertexes As Boolean = False
            Dim newPolyline As New dxfPolyline
            Dim dxfPolylineVertexes As New List(Of Double)
            newPolyline.closed = False
            For i = 0 To dxfValues.Count - 1 Step 2

                key = dxfValues(i)
                value = dxfValues(i + 1)
                Select Case key

                    ' Group 8 is read anywhere in the buffer, so if vertices repeat it, the last
                    ' value in the buffer becomes the layer.
                    Case "8"
                        newPolyline.layerName = value

                    ' Only the header's flag is read; VERTEX records also carry group 70, which is
                    ' ignored once addvertexes is set.
                    Case "70" ''closed or open
                        If Not addvertexes Then
                            value = value.Trim
                            Select Case value
                                Case "0"
                                    newPolyline.closed = False
                                Case "1"
                                    newPolyline.closed = True
                            End Select
                        End If
                    Case "0"

                        If value = "VERTEX" Then addvertexes = True

                    Case "10"

                        If addvertexes Then dxfPolylineVertexes.Add(my_parse_num(value) + dx)
                    Case "20"

                        If addvertexes Then dxfPolylineVertexes.Add(my_parse_num(value) + dy)
                    Case "30"

                        ' checkEgsa walks these vertices with a stride of 3, so each vertex has to
                        ' contribute exactly three values for x and y to stay aligned.
                        If addvertexes Then dxfPolylineVertexes.Add(my_parse_num(value))

                End Select

            Next i

            newPolyline.Vertices = dxfPolylineVertexes
            dxfPolylines.Add(newPolyline)
        End Sub

        ''' <summary>
        ''' Builds one TEXT entity. The insertion point is shifted by dx and dy, while Z and the
        ''' height from group 40 are kept as read.
        ''' </summary>
        Private Sub addEscText(ByVal dxfValues As List(Of String), ByVal dx As Double, ByVal dy As Double)
            Dim i As Integer
            Dim key As String
            Dim value As String
            Dim dxfText As New dxfText
            Dim sb As StringBuilder
            Dim c As Char
            For i = 0 To dxfValues.Count - 1 Step 2
                key = dxfValues(i)
                value = dxfValues(i + 1)

                Select Case key
                    Case "10"
                        dxfText.X = my_parse_num(value) + dx
                    Case "20"
                        dxfText.Y = my_parse_num(value) + dy
                    Case "30"
                        dxfText.Z = my_parse_num(value)
                    Case "8"
                        dxfText.layerName = value
                    Case "40"
                        dxfText.Height = my_parse_num(value)
                    ' Only the letters, digits and spaces of the string are kept, so "A-12.5"
                    ' becomes "A125"; letters of any script count.
                    Case "1"
                        sb = New StringBuilder
                        For Each c In value
                            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                                sb.Append(c)
                            End If
                        Next c
                        dxfText.Text = sb.ToString()
                End Select
            Next i

            dxfTexts.Add(dxfText)
        End Sub

        ''' <summary>
        ''' MTEXT content can be split over several group 3 chunks and a group 1. They are joined in
        ''' the order they appear in the buffer and filtered once afterwards.
        ''' </summary>
        Private Sub addEscMtext(ByVal dxfValues As List(Of String), _
     ByVal dx As Double, ByVal dy As Double)
            Dim i As Integer
            Dim key As String
            Dim value As String
            Dim dxfText As New dxfMtext
            Dim textStr As String = ""
            For i = 0 To dxfValues.Count - 1 Step 2
                key = dxfValues(i)
                value = dxfValues(i + 1)

                Select Case key
                    Case "10"
                        dxfText.X = my_parse_num(value) + dx
                    Case "20"
                        dxfText.Y = my_parse_num(value) + dy
                    Case "30"
                        dxfText.Z = my_parse_num(value)
                    Case "8"
                        dxfText.layerName = value
                    Case "40"
                        dxfText.Height = my_parse_num(value)
                    Case "1"

                        textStr &= value
                    Case "3"
                        textStr &= value

                End Select
            Next i
            Dim sb As New StringBuilder
            Dim c As Char
            ' Filtering after the join drops backslashes, braces and punctuation but keeps the
            ' letters of inline formatting codes, so "\PHi" becomes "PHi".
            For Each c In textStr
                If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                    sb.Append(c)
                End If
            Next c
            dxfText.Text = sb.ToString()

            dxfMtexts.Add(dxfText)
        End Sub
        ''' <summary>
        ''' The start point comes from groups 10/20/30 and the end point from 11/21/31. Both X
        ''' values get dx and both Y values get dy, while Z stays as read.
        ''' </summary>
        Private Sub addEscLine(ByVal dxfValues As List(Of String), ByVal dx As Double, ByVal dy As Double)
            Dim i As Integer
            Dim key As String
            Dim value As String
            Dim dxfLine As New dxfLine
            For i = 0 To dxfValues.Count - 1 Step 2
                key = dxfValues(i)
                value = dxfValues(i + 1)

                Select Case key
                    Case "10"
                        dxfLine.X1 = my_parse_num(value) + dx
                    Case "20"
                        dxfLine.Y1 = my_parse_num(value) + dy
                    Case "30"
                        dxfLine.Z1 = my_parse_num(value)
                    Case "11"
                        dxfLine.X2 = my_parse_num(value) + dx
                    Case "21"
                        dxfLine.Y2 = my_parse_num(value) + dy
                    Case "31"
                        dxfLine.Z2 = my_parse_num(value)
                    Case "8"
                        dxfLine.layerName = value
                End Select
            Next i

            dxfLines.Add(dxfLine)
        End Sub
        ''' <summary>
        ''' A group missing from the buffer leaves that field at 0 without any shift, since the
        ''' structure starts zeroed.
        ''' </summary>
        Private Sub addEscPoint(ByVal dxfValues As List(Of String), ByVal dx As Double, ByVal dy As Double)
            Dim i As Integer
            Dim key As String
            Dim value As String
            Dim dxfPoint As New dxfPoint
            For i = 0 To dxfValues.Count - 1 Step 2
                key = dxfValues(i)
                value = dxfValues(i + 1)
                Select Case key
                    Case "10"
                        dxfPoint.X = my_parse_num(value) + dx
                    Case "20"
                        dxfPoint.Y = my_parse_num(value) + dy
                    Case "30"
                        dxfPoint.Z = my_parse_num(value)
                    Case "8"
                        dxfPoint.layerName = value
                End Select
            Next i
            dxfPoints.Add(dxfPoint)
        End Sub
        ''' <summary>
        ''' The color is kept as trimmed text; rgbColor converts it later with CInt.
        ''' </summary>
        Private Sub addEscLayer(ByVal layerValues As List(Of String))
            Dim i As Integer
            Dim key As String
            Dim value As String
            Dim dxfLayer As New dxfLayer
            For i = 0 To layerValues.Count - 1 Step 2
                key = layerValues(i)
                value = layerValues(i + 1)

                Select Case key
                    Case "2"
                        dxfLayer.name = value
                    Case "62"
                        dxfLayer.dxfColor = value.Trim
                End Select
            Next i

            dxfLayers.Add(dxfLayer)
        End Sub

    End Class
    Public Structure dxfPoint
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim layerName As String
    End Structure
    Public Structure dxfLine
        Dim X1 As Double
        Dim Y1 As Double
        Dim Z1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim Z2 As Double
        Dim layerName As String
    End Structure
    Public Structure dxfMtext
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim Text As String
        Dim layerName As String
        Dim Height As Double
    End Structure

    Public Structure dxfText
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim Text As String
        Dim layerName As String
        Dim Height As Double
    End Structure
    ''' <summary>
    ''' Vertices is a flat list of x, y, z triples as filled in by addEscPolyline.
    ''' </summary>
    Public Structure dxfPolyline
        Dim Vertices As List(Of Double)
        Dim closed As Boolean

        Dim layerName As String
    End Structure
    ''' <summary>
    ''' Vertices holds flat x, y pairs; Elavation comes from group 38.
    ''' </summary>
    Public Structure dxfLwpolyline
        Dim Vertices As List(Of Double)
        Dim Closed As Boolean
        Dim layerName As String
        Dim Elavation As Double
    End Structure
End Class
