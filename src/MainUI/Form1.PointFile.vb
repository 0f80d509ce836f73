' Converts a delimited text file of projected points into a KML document, and separately drives a
' background conversion with a progress panel. On the convert click, each line is split by the
' chosen separator and its column count is checked against the selected option. The fields are
' parsed into listPoint objects, and the whole set is checked against fixed easting and northing
' bounds. Each point then becomes a Placemark with latitude and longitude from
' CoordinateConverter, sharing one style, before the document is saved. Any failing step shows a
' message and stops before anything is saved.
Imports gs2wg
Imports KML
Imports System.IO
Imports System.ComponentModel



Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' VARIABLES *********************************************

    Private InputPath As String
    ''' <summary>
    ''' Cleared together with InputPath by the completion handler; the direct conversion reads
    ''' _documentName instead.
    ''' </summary>
    Private DocumentName As String
    Private IconPath As String
    ''' <summary>
    ''' Copied unchanged onto every placemark.
    ''' </summary>
    Private AltitudeMode As String
    ''' <summary>
    ''' TextHeight and IconScale are copied into the single label style shared by all placemarks.
    ''' </summary>
    Private TextHeight As Double
    ''' <summary>
    ''' Picks the icon in ConvertFileToKml; a value that matches no case leaves IconPath as it was.
    ''' </summary>
    Private SelectedUnit As String
    Private IconScale As Double
    ''' <summary>
    ''' Opened by ConvertFileToKml, so it must name a readable file before the click.
    ''' </summary>
    Private _coordinatesFilePath As String
    Private _documentName As String
    ''' <summary>
    ''' Used whole as one separator string, so multi-character separators work.
    ''' </summary>
    Private _fieldSeparator As String
    Private _programFolder As String
    ''' <summary>
    ''' Must already be created before StartWorker runs, because that method only sets its flags and
    ''' starts it.
    ''' </summary>
    Private ConversionWorker As BackgroundWorker

    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton12 As System.Windows.Forms.RadioButton
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label

    ' MENÚ **************************************************************************************************************

    Private Sub ConvertFileToKml(sender As Object, e As EventArgs) Handles Button6.Click

        ' The conversion runs only when this call with 64 returns True; otherwise the click does
        ' nothing.
        If ResourceHost.ResourceStrings.ek1h56Rnab(64) Then
            'Defino icono
            Select Case SelectedUnit
                Case "epipedo19"
                    IconPath = "http://maps.google.com/mapfiles/kml/paddle/red-circle.png"
                Case "epipedo5"
                    IconPath = "http://maps.google.com/mapfiles/kml/paddle/grn-circle.png"
                Case "epipedo7"
                    IconPath = "http://maps.google.com/mapfiles/kml/paddle/blu-circle.png"
                Case "epipedo8"
                    IconPath = "https://images.example/logo.png"
            End Select

            'Defino listas
            Dim listaPuntosFile As List(Of listPoint) = New List(Of listPoint)

            ' This outer Try covers opening and reading the file, and the inner one covers parsing
            ' a line. The first failing line ends the handler, so no partial document is saved,
            ' and Exit Sub inside Using still closes the reader.
            Try 'leer fichero de puntos y pasarlo a la lista de puntos**************************************

                Using sreader As New StreamReader(_coordinatesFilePath)
                While sreader.Peek >= 0
                    Dim str As String = sreader.ReadLine
                    'Para que salte si la línea está vacía
                    If str <> "" Then
                        Dim spl As String()
                        ' StringSplitOptions.None keeps empty fields, so "P1;;4200000" with ";"
                        ' yields 3 columns, and a trailing separator adds one more.
                        spl = str.Split({_fieldSeparator}, StringSplitOptions.None)
                        Dim numero_columnas As Integer = UBound(spl) + 1
                        ' Checked on every line, so a file that mixes column counts stops at its
                        ' first line that disagrees with the checked option.
                        If RadioButton12.Checked = True AndAlso numero_columnas <> 5 Then
                            MessageBox.Show("Activada opción 1.Nombre PK,X,Y,Z,Código - No coincide con fichero, seleccione otras opción de columnas o cambie fichero" _
                            , "Error - Revisar opciones", MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        ElseIf RadioButton13.Checked = True AndAlso numero_columnas <> 4 Then
                            MessageBox.Show("Activada opción 2.Nombre PK,X,Y,Z - No coincide con fichero, seleccione otras opción de columnas o cambie fichero" _
                           , "Error - Revisar opciones", MessageBoxButtons.OK, _
                           MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        ElseIf RadioButton14.Checked = True AndAlso numero_columnas <> 3 Then
                            MessageBox.Show("Activada opción 3. Nombre PK,X,Y - No coincide con fichero, seleccione otras opción de columnas o cambie fichero" _
                           , "Error - Revisar opciones", MessageBoxButtons.OK, _
                           MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        Else
                            ' When no option is checked, a line of any count reaches here; with 2
                            ' or 6 columns the point is added with none of its fields set.
                            Try
                                'Creo Objeto listPoint
                                Dim puntoFile As New listPoint
                                If numero_columnas = 3 Then
                                    puntoFile.name = spl(0)
                                    ' X is the second column and Y the third in every layout; Z
                                    ' and Code are filled only for 4 and 5 columns.
                                    puntoFile.X = ParseCoordinate(spl(1))
                                    puntoFile.Y = ParseCoordinate(spl(2))
                                End If
                                If numero_columnas = 4 Then
                                    puntoFile.name = spl(0)
                                    puntoFile.X = ParseCoordinate(spl(1))
                                    puntoFile.Y = ParseCoordinate(spl(2))
                                    puntoFile.Z = ParseCoordinate(spl(3))
                                End If
                                If numero_columnas = 5 Then
                                    puntoFile.name = spl(0)
                                    puntoFile.X = ParseCoordinate(spl(1))
                                    puntoFile.Y = ParseCoordinate(spl(2))
                                    puntoFile.Z = ParseCoordinate(spl(3))
                                    puntoFile.Code = spl(4)
                                End If

                                'Añado a la lista
                                listaPuntosFile.Add(puntoFile)
                            Catch ex As Exception
                                MessageBox.Show("Error importanto puntos, reviase el formato de las cordenadas y las opciones seleccionadas, reviase que sean consecuentes. Detalles:" _
                                , "Error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End Try

                        End If
                    End If
                End While
                End Using
            Catch ex As Exception
                MessageBox.Show("Error leyendo puntos, reviase que no hay filas vacias y  que el txt o csv este bien formateado." _
                                , "Error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try
            'Comprobar puntos dentro de España*******************************************************************
            Try
                ' An empty list passes, because the loop in AllPointsInRange never runs and it
                ' returns True.
                If AllPointsInRange(listaPuntosFile) = False Then
                    MessageBox.Show("Puntos fuera de Península, canarias o fuera de UTM zona 28, 29 o30", "Error", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            Catch ex As Exception
                MessageBox.Show("error al comprobar si los puntos están en rango: (80000 > X >1050000) y (3760000 > Y > 4660000) ; Detalles:" _
                                , "Error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try


            ' Cálculos y exportación de puntos *************************************************************
            Try
                ' si la lista es mayor que cero
                If listaPuntosFile.Count > 0 Then
                    'Instanciar objeto Document (para kmz)
                    Dim doc As Document = New Document()
                    Dim pst As placemarkStyle = New placemarkStyle()

                    ' One converter is reused for every point.
                    Dim converter As CoordinateConverter = New CoordinateConverter

                    'Creo documento
                    doc.SetName(_documentName)
                    'Crear estilo etiqueta
                    pst.styleName = "estiloEtiquetas"
                    pst.iconPath = IconPath
                    pst.iconScale = IconScale
                    pst.textHeight = TextHeight

                    ' añado estilo al doc
                    doc.addPlacemarkStyle(pst)

                    ' Añadir a cada punto de la lista plcMark y guardarlo en el doc
                    For Each punto As listPoint In listaPuntosFile

                        Dim plcMark As Placemark = New Placemark

                        'Settings del placemark
                        plcMark.altitudeMode = AltitudeMode

                        ' Only 5-column lines carry a Code, so only they get a description.
                        If punto.Code <> "" Then
                            plcMark.description = punto.Code
                        End If

                        ' Latitude and longitude are both computed from the same X,Y pair of the
                        ' point.
                        plcMark.lat = converter.latwgs(punto.X, punto.Y)
                        plcMark.lng = converter.lonwgs(punto.X, punto.Y)
                        plcMark.name = punto.name
                        ' Same literal as pst.styleName, so every placemark refers to the one
                        ' style added to doc.
                        plcMark.styleName = "estiloEtiquetas"
                        If punto.Z = 0 Then
                            plcMark.z = 0
                        Else
                            plcMark.z = punto.Z
                        End If

                        ' Añadir punto a documento KML
                        doc.addPlacemark(plcMark)
                    Next

                    'Guardar documento KML
                    doc.save()
                End If

                ' Shown even when the list is empty, since only building and saving the document
                ' is guarded by the count.
                MessageBox.Show("Exportados puntos obtenidos a KMZ", _
                            "Operación completada", MessageBoxButtons.OK, _
                            MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            Catch ex As Exception
                MessageBox.Show("error al exportar a KMZ o al realizar las conversiones; error: " _
                                , "Error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try


            ' Reached only after the export block completes without an exception; every earlier
            ' Exit Sub leaves the button enabled for another try.
            Button6.Enabled = False
        End If

    End Sub
    ' MENÚ .********************************************************************************
    Private Sub HandleGroupBox8Enter(sender As Object, e As EventArgs) Handles GroupBox8.Enter

    End Sub
    Private Sub OpenForumLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        'abrir link al pulsar
        System.Diagnostics.Process.Start("https://forum.example/tools")
    End Sub

    ' Funciones *********************************************************************************************************

    ' Funciones para comprobar valores en rango (simplificado UTM)*****************************************************

    Private Function IsEastingInRange(ByVal nord_val As Double) As Boolean
        ' Both bounds are exclusive: 80000 itself fails and 450000 passes.
        If (nord_val > 80000 And nord_val < 1050000) Then
            Return True
        End If
        Return False
    End Function
    Private Function IsNorthingInRange(ByVal nord_val As Double) As Boolean
        ' For example, 4200000 passes, while 4660000 and 4700000 fail.
        If (nord_val > 3760000 And nord_val < 4660000) Then
            Return True
        End If
        Return False
    End Function
    'Comprobar todo el fichero  y devolver true or false
    Private Function AllPointsInRange(ByVal pointsFile As List(Of listPoint)) As Boolean
        ' Stops at the first point out of range, testing X before Y.
        For Each punto As listPoint In pointsFile
            If IsEastingInRange(punto.X) = False Then
                Return False
            End If
            If IsNorthingInRange(punto.Y) = False Then
                Return False
            End If
        Next
        Return True
    End Function

    ' Funciones para cambiar "," por "." donde sea necesario en la lectura de puntos ******************************

    Private Function ParseCoordinate(ByVal numeric As String) As Double

        ' Taken from the current culture, so the same file can parse differently on machines with
        ' different regional settings.
        Dim current As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator


        ' With a comma culture the text goes to CDbl as is, so "452310,5" gives 452310.5.
        If current = "," Then
            Return CDbl(numeric)
        End If

        ' Any other culture has each "." replaced by its own separator; with "." the text is
        ' unchanged and "452310.5" gives 452310.5.
        Return (CDbl(numeric.Replace(".", current)))

    End Function
    ''' <summary>
    ''' Starts the background work from the click, showing the progress panel first so it is visible
    ''' while the worker runs.
    ''' </summary>
    Private Sub StartWorker(sender As Object, e As EventArgs) Handles Button8.Click


        ' Clears any status left by a previous run.
        Label4.Text = ""
        Panel1.Enabled = True
        Panel1.Show()
        Panel1.BringToFront()

        ' Both flags are set again on each click, before the worker starts.
        ConversionWorker.WorkerReportsProgress = True
        ConversionWorker.WorkerSupportsCancellation = True


        ' BackgroundWorker throws InvalidOperationException if this is called while a previous run
        ' is still busy.
        ConversionWorker.RunWorkerAsync()
    End Sub

    ' Cosas para crear proceso en segundo plano **************************************************************************

    Private Sub OnWorkerCompleted(ByVal sender As Object, _
    ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        ' When this call with 68 returns True, the completion is ignored and the panel stays as it
        ' is.
        If ResourceHost.ResourceStrings.ek1h56Rnab(68) Then
            'no hacer nada
        Else
            ' An error is checked before cancellation, so a run that both failed and was cancelled
            ' reports the error.
            If Not (e.Error Is Nothing) Then
                Label4.Text = "Error"
                Panel1.Hide()
                Panel1.Enabled = False
                MessageBox.Show("Error al cargar la tabla. Pero ningun aviso mas detallado?" _
                                , "Error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
                'Limpiar campos
                TextBox1.Text = ""
                ' After an error, the inputs are cleared and Button8 is disabled, so a new file
                ' must be chosen before running again.
                InputPath = ""
                TextBox2.Text = ""
                DocumentName = ""
                Button8.Enabled = False
            ElseIf e.Cancelled Then
                ' Cancellation leaves the inputs and Button8 as they were, so the same run can be
                ' started again at once.
                Label4.Text = "Cancel"
                Panel1.Hide()
                Panel1.Enabled = False
                MessageBox.Show("Proceso cancelado" _
                                , "Operación Cancelada", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                ' Success hides and disables the panel like the other branches, then clears the
                ' inputs as the error branch does.
                Label4.Text = "Done!"
                'Sacar barra de carga
                Panel1.Hide()
                Panel1.Enabled = False
                MessageBox.Show("Proceso de creación exitoso. C:\Users\usuario\Desktop\E_Sup2Kml_TO_KMZ", _
                                "Trabajo completado", MessageBoxButtons.OK, _
                                MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                'Limpiar campos
                TextBox1.Text = ""
                InputPath = ""
                TextBox2.Text = ""
                DocumentName = ""
                ' Deshabilitar boton
                Button8.Enabled = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Shows the state object passed with each report rather than the percentage; CStr turns a
    ''' Nothing state into an empty label.
    ''' </summary>
    Private Sub OnWorkerProgressChanged(ByVal sender As Object, _
    ByVal e As System.ComponentModel.ProgressChangedEventArgs)

        ' Display the progress percentage as text in the Label
        ' control.

        Label4.Text = CStr(e.UserState)

    End Sub

End Class
