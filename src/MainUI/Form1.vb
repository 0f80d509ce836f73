' Drives a desktop form that collects file paths and display options for writing KML output, and
' builds point placemarks from comma-delimited coordinate strings. Two independent path pairs feed
' it. A text input with a KML destination enables Button8, and an XML source with a KML
' destination enables Button6. Click, check and value handlers copy control state into form-level
' fields such as SelectedUnit, AltitudeMode, Tessellate, TextHeight, IconScale, LineWidth and
' _fieldSeparator, keeping those fields in step with the controls. The load handler sets defaults
' and attaches the background conversion worker's handlers, so it must run before that worker
' starts.
Imports System.IO
Imports System.Math
Imports Microsoft.Win32
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown_dx As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_dy As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label

    ''' <summary>
    ''' Shows the open dialog and stores the chosen path in InputPath. FileName is cleared first, so
    ''' a cancelled dialog leaves it empty and the previous InputPath and TextBox1 stay as they
    ''' were. Button8 is enabled only once both InputPath and DocumentName are non-empty, so either
    ''' picker may be used first.
    ''' </summary>
    Private Sub ChooseInputFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Try

            Me.OpenFileDialog1.Title = "Select TEXT file to be converted..."
            Me.OpenFileDialog1.FileName = ""
            Me.OpenFileDialog1.Filter = "TEXT files (*.*)|*.*"

            Me.OpenFileDialog1.ShowDialog(Me)

            If Me.OpenFileDialog1.FileName <> "" Then
                InputPath = Me.OpenFileDialog1.FileName
                Me.TextBox1.Text = Me.OpenFileDialog1.FileName
            End If

            If InputPath <> "" And DocumentName <> "" Then
                Me.Button8.Enabled = True
            End If

        Catch ex As Exception
            ' Any exception, whatever its cause, ends in the same warning box, and the handler
            ' returns without changing further state.
            MessageBox.Show("An error ocurred. Possible reasons: the file is not compatible..." _
                            , "Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button1)
            Return
        End Try
    End Sub


    ''' <summary>
    ''' Runs on form load. Setting RadioButton1.Checked raises its CheckedChanged handler when the
    ''' state actually changes, which sets AltitudeMode to clampToGround. CheckBox6 starts ticked.
    ''' </summary>
    Private Sub InitializeForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Button8 stays disabled until both conversion paths are picked, and Panel1 starts hidden
        ' and disabled.
        Me.Button8.Enabled = False
        Me.Panel1.Enabled = False
        Me.Panel1.Hide()
        Me.RadioButton1.Checked = True
        Me.CheckBox6.Checked = True

        ' _programFolder holds the folder the executable runs from.
        _programFolder = My.Application.Info.DirectoryPath
        LatestVersion = My.Application.Info.Version.ToString

        ' The worker's three events are wired here rather than with Handles, so the worker must
        ' not be started before Load has run. Each event goes to its matching work, progress or
        ' completion method.
        AddHandler ConversionWorker.DoWork, AddressOf ConvertWorker_DoWork
        AddHandler ConversionWorker.ProgressChanged, AddressOf OnWorkerProgressChanged
        AddHandler ConversionWorker.RunWorkerCompleted, AddressOf OnWorkerCompleted

    End Sub


    ''' <summary>
    ''' Mirrors ChooseInputFile for the destination. It stores the save path in DocumentName and
    ''' TextBox2, keeps the old value on cancel because FileName is cleared first, and applies the
    ''' same two-path test for Button8.
    ''' </summary>
    Private Sub ChooseOutputFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Try

            Me.SaveFileDialog1.Title = "Set the KML file destination..."
            Me.SaveFileDialog1.FileName = ""
            Me.SaveFileDialog1.Filter = "KML files (*.kml)|*.kml"

            Me.SaveFileDialog1.ShowDialog(Me)

            If Me.SaveFileDialog1.FileName <> "" Then
                DocumentName = Me.SaveFileDialog1.FileName
                Me.TextBox2.Text = Me.SaveFileDialog1.FileName
            End If

            If InputPath <> "" And DocumentName <> "" Then
                Me.Button8.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show("An error ocurred. Possible reasons: the file is not compatible..." _
                            , "Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button1)
            Return
        End Try

    End Sub


    ''' <summary>
    ''' Builds one KML Placemark for each entry whose fourth comma field equals currentlayer; other
    ''' entries add nothing, and an empty list returns an empty string. Coordinates are copied as
    ''' text without parsing. For example, entries "1,2,3,A" and "4,5,6,B" with currentlayer "A",
    ''' styleurl "#s" and altitudeModeValue "absolute" give
    ''' &lt;Placemark&gt;&lt;styleUrl&gt;#s&lt;/styleUrl&gt;&lt;Point&gt;&lt;altitudeMode&gt;absolute&lt;/altitudeMode&gt;&lt;coordinates&gt;1,2,3&lt;/coordinates&gt;&lt;/Point&gt;&lt;/Placemark&gt;.
    ''' </summary>
    Public Function KmlPoint(ByVal dxfpointlist As List(Of String), ByVal currentlayer As String, ByVal styleurl As String, ByVal altitudeModeValue As String) As String
        'dxfpointlist contains strings like "x,y,z,layername"

        Dim thexostring_arithmos As Integer
        Dim xcoordpoint As String
        Dim ycoordpoint As String
        Dim zcoordpoint As String

        Dim KML As String

        KML = ""

        For thexostring_arithmos = 0 To (dxfpointlist.Count - 1)

            '    a ARRAY TO HOLD THE FIELDS:  x, y, z, layer name

            Dim dxfpointstr As String
            dxfpointstr = dxfpointlist(thexostring_arithmos)

            Dim dxfpointfields() As String
            ' An entry with fewer than four fields makes the indexing below throw
            ' IndexOutOfRangeException, and fields past the fourth are ignored.
            dxfpointfields = dxfpointstr.Split(","c)

            xcoordpoint = dxfpointfields(0)
            ycoordpoint = dxfpointfields(1)
            zcoordpoint = dxfpointfields(2)


            Dim layerpointname As String
            layerpointname = dxfpointfields(3)


            If layerpointname = currentlayer Then

                KML &= "<Placemark>"
                KML &= "<styleUrl>" & styleurl & "</styleUrl>"
                KML &= "<Point>"
                KML &= "<altitudeMode>" & altitudeModeValue & "</altitudeMode>"

                KML &= "<coordinates>"
                ' Writes the coordinates in x,y,z order, separated by commas, exactly as the entry
                ' gave them.
                KML = KML & xcoordpoint & "," & ycoordpoint & "," & zcoordpoint
                KML &= "</coordinates>"

            End If

            ' Uses the same test as the block above, so each opening Placemark and Point tag gets
            ' its closing pair.
            If layerpointname = currentlayer Then

                KML &= "</Point>"
                KML &= "</Placemark>"

            End If

        Next

        ' The result is a plain concatenation of Placemark elements with no separators or
        ' enclosing element.
        Return KML

    End Function


    ''' <summary>
    ''' The four picture boxes act as a single-choice group. A box reacts only while its border is
    ''' FixedSingle, meaning unselected. It then shows as selected (Fixed3D, white) and resets the
    ''' other three, so clicking the already selected box does nothing. This one sets SelectedUnit
    ''' to "epipedo19".
    ''' </summary>
    Private Sub HandlePictureBox1Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click


        If Me.PictureBox1.BorderStyle = BorderStyle.FixedSingle Then
            Me.PictureBox1.BorderStyle = BorderStyle.Fixed3D
            Me.PictureBox1.BackColor = Color.White
            SelectedUnit = "epipedo19"
            Me.PictureBox2.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox2.BackColor = SystemColors.Control
            Me.PictureBox3.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox3.BackColor = SystemColors.Control
            Me.PictureBox4.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox4.BackColor = SystemColors.Control
        End If


    End Sub




    ''' <summary>
    ''' Follows the same selection pattern as PictureBox1, setting SelectedUnit to "epipedo7".
    ''' </summary>
    Private Sub HandlePictureBox3Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click

        If Me.PictureBox3.BorderStyle = BorderStyle.FixedSingle Then
            Me.PictureBox3.BorderStyle = BorderStyle.Fixed3D
            Me.PictureBox3.BackColor = Color.White
            SelectedUnit = "epipedo7"
            Me.PictureBox2.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox2.BackColor = SystemColors.Control
            Me.PictureBox1.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox1.BackColor = SystemColors.Control
            Me.PictureBox4.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox4.BackColor = SystemColors.Control
        End If


    End Sub

    ''' <summary>
    ''' Follows the same selection pattern as PictureBox1, setting SelectedUnit to "epipedo8".
    ''' </summary>
    Private Sub HandlePictureBox4Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click


        If Me.PictureBox4.BorderStyle = BorderStyle.FixedSingle Then
            Me.PictureBox4.BorderStyle = BorderStyle.Fixed3D
            Me.PictureBox4.BackColor = Color.White
            SelectedUnit = "epipedo8"
            Me.PictureBox2.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox2.BackColor = SystemColors.Control
            Me.PictureBox3.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox3.BackColor = SystemColors.Control
            Me.PictureBox1.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox1.BackColor = SystemColors.Control
        End If

    End Sub


    ''' <summary>
    ''' Follows the same selection pattern as PictureBox1, setting SelectedUnit to "epipedo5".
    ''' </summary>
    Private Sub HandlePictureBox2Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click


        If Me.PictureBox2.BorderStyle = BorderStyle.FixedSingle Then
            Me.PictureBox2.BorderStyle = BorderStyle.Fixed3D
            Me.PictureBox2.BackColor = Color.White
            SelectedUnit = "epipedo5"
            Me.PictureBox4.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox4.BackColor = SystemColors.Control
            Me.PictureBox3.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox3.BackColor = SystemColors.Control
            Me.PictureBox1.BorderStyle = BorderStyle.FixedSingle
            Me.PictureBox1.BackColor = SystemColors.Control
        End If


    End Sub



    ''' <summary>
    ''' When checked, enables the height spinner, copies its value into TextHeight and clears
    ''' UseTextLabels. When unchecked, disables the spinner and sets UseTextLabels, leaving
    ''' TextHeight at its last value.
    ''' </summary>
    Private Sub HandleRadioButton5CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged

        If Me.RadioButton5.Checked = True Then
            Me.NumericUpDown1.Enabled = True
            TextHeight = Convert.ToDouble(Me.NumericUpDown1.Value)
            UseTextLabels = False
        Else
            Me.NumericUpDown1.Enabled = False
            UseTextLabels = True
        End If


    End Sub
    ''' <summary>
    ''' Both ValueChanged and MouseClick copy the spinner into TextHeight, converting Decimal to
    ''' Double. The same pairing is used for IconScale and LineWidth below.
    ''' </summary>
    Private Sub HandleNumericUpDown1ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        TextHeight = Convert.ToDouble(Me.NumericUpDown1.Value)
    End Sub

    Private Sub HandleNumericUpDown1MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NumericUpDown1.MouseClick
        TextHeight = Convert.ToDouble(Me.NumericUpDown1.Value)
    End Sub
    Private Sub HandleNumericUpDown2ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown2.ValueChanged
        IconScale = Convert.ToDouble(Me.NumericUpDown2.Value)
    End Sub

    Private Sub HandleNumericUpDown2MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NumericUpDown2.MouseClick
        IconScale = Convert.ToDouble(Me.NumericUpDown2.Value)
    End Sub
    Private Sub HandleNumericUpDown3ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown3.ValueChanged
        LineWidth = Convert.ToDouble(Me.NumericUpDown3.Value)
    End Sub

    Private Sub HandleNumericUpDown3MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NumericUpDown3.MouseClick
        LineWidth = Convert.ToDouble(Me.NumericUpDown3.Value)
    End Sub
    ''' <summary>
    ''' Sets clampToGround and re-enables CheckBox6 but does not touch Tessellate, which keeps
    ''' whatever value was last stored.
    ''' </summary>
    Private Sub HandleRadioButton1CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged

        If Me.RadioButton1.Checked = True Then
            AltitudeMode = "clampToGround"
            Me.CheckBox6.Enabled = True
        End If


    End Sub
    ''' <summary>
    ''' The absolute mode forces Tessellate to 0 and locks CheckBox6 unticked, so tessellation is
    ''' offered only while clampToGround is chosen.
    ''' </summary>
    Private Sub HandleRadioButton2CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged

        If Me.RadioButton2.Checked = True Then
            AltitudeMode = "absolute"
            Tessellate = 0
            Me.CheckBox6.Checked = False
            Me.CheckBox6.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as the absolute mode, for relativeToGround.
    ''' </summary>
    Private Sub HandleRadioButton3CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged

        If Me.RadioButton3.Checked = True Then
            AltitudeMode = "relativeToGround"
            Tessellate = 0
            Me.CheckBox6.Checked = False
            Me.CheckBox6.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Maps the tick state to 1 or 0 in Tessellate.
    ''' </summary>
    Private Sub HandleCheckBox6CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Me.CheckBox6.Checked = True Then
            Tessellate = 1
        Else
            Tessellate = 0
        End If


    End Sub


    ''' <summary>
    ''' Relabels RadioButton12 to 14 with metre values when checked. The _fieldSeparator assignment
    ''' sits outside the If, so it runs on every CheckedChanged, both when this button becomes
    ''' checked and when it is unchecked.
    ''' </summary>
    Private Sub HandleRadioButton10CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton10.CheckedChanged

        If Me.RadioButton10.Checked = True Then
            Me.RadioButton12.Text = "Opisio2D=2.5m, Bathos=1m"
            Me.RadioButton13.Text = "Opisio2D=2m, Bathos=0.8m"
            Me.RadioButton14.Text = "Opisio2D=1.5m, Bathos=0.6m"
        End If

        _fieldSeparator = "ΒΑΡΗ"

    End Sub
    ''' <summary>
    ''' Works the same as RadioButton10, with centimetre labels and its own _fieldSeparator value.
    ''' </summary>
    Private Sub HandleRadioButton11CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton11.CheckedChanged

        If Me.RadioButton11.Checked = True Then
            Me.RadioButton12.Text = "Opisio2D=2.5cm, Bathos=1cm"
            Me.RadioButton13.Text = "Opisio2D=2cm, Bathos=0.8cm"
            Me.RadioButton14.Text = "Opisio2D=1.5cm, Bathos=0.6cm"
        End If

        _fieldSeparator = "ΕΛΑΦΡΗ"

    End Sub


    ''' <summary>
    ''' Builds the three labels from TextBox5 alone, repeating its text four, three and two times.
    ''' With TextBox5 "x", RadioButton12 reads "Opisio2D=x , Bathos=xxx" and RadioButton14 reads
    ''' "Opisio2D=x , Bathos=x". _fieldSeparator takes TextBox5's text on every state change.
    ''' </summary>
    Private Sub HandleRadioButton9CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton9.CheckedChanged

        If Me.RadioButton9.Checked = True Then
            Me.RadioButton12.Text = "Opisio2D=" & Me.TextBox5.Text & " , Bathos=" & Me.TextBox5.Text & "" & Me.TextBox5.Text & "" & Me.TextBox5.Text & ""
            Me.RadioButton13.Text = "Opisio2D=" & Me.TextBox5.Text & " , Bathos=" & Me.TextBox5.Text & "" & Me.TextBox5.Text & ""
            Me.RadioButton14.Text = "Opisio2D=" & Me.TextBox5.Text & " , Bathos=" & Me.TextBox5.Text & ""
        End If

        _fieldSeparator = Me.TextBox5.Text
    End Sub

    ''' <summary>
    ''' Typing in TextBox5 rebuilds the same labels, updates _fieldSeparator and selects
    ''' RadioButton9. If RadioButton9 was not yet checked, that raises its CheckedChanged handler,
    ''' which repeats the same updates.
    ''' </summary>
    Private Sub HandleTextBox5TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

        Me.RadioButton12.Text = "Opisio2D=" & Me.TextBox5.Text & " , Bathos=" & Me.TextBox5.Text & "" & Me.TextBox5.Text & "" & Me.TextBox5.Text & ""
        Me.RadioButton13.Text = "Opisio2D=" & Me.TextBox5.Text & " , Bathos=" & Me.TextBox5.Text & "" & Me.TextBox5.Text & ""
        Me.RadioButton14.Text = "Opisio2D=" & Me.TextBox5.Text & " , Bathos=" & Me.TextBox5.Text & ""
        _fieldSeparator = Me.TextBox5.Text
        Me.RadioButton9.Checked = True

    End Sub

    ''' <summary>
    ''' Picks the source for the second, separate path pair, storing the XML path in
    ''' _coordinatesFilePath and TextBox4. Button6 is enabled only when both _coordinatesFilePath
    ''' and _documentName are non-empty. These fields are independent of InputPath and DocumentName,
    ''' which govern Button8.
    ''' </summary>
    Private Sub ChooseSourceFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Try

            Me.OpenFileDialog1.Title = "Select XML file of Building Recognition form..."
            Me.OpenFileDialog1.FileName = ""
            Me.OpenFileDialog1.Filter = "XML files (*.xml)|*.xml"

            Me.OpenFileDialog1.ShowDialog(Me)

            If Me.OpenFileDialog1.FileName <> "" Then
                _coordinatesFilePath = Me.OpenFileDialog1.FileName
                Me.TextBox4.Text = Me.OpenFileDialog1.FileName
            End If

            If _coordinatesFilePath <> "" And _documentName <> "" Then
                Me.Button6.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show("An error ocurred. Possible reasons: the file is not compatible..." _
                            , "Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button1)
            Return
        End Try


    End Sub

    ''' <summary>
    ''' Picks the destination for the XML path pair. It stores the save path in _documentName and
    ''' TextBox3, keeps the old value on cancel because FileName is cleared first, and uses the same
    ''' two-path test for Button6.
    ''' </summary>
    Private Sub ChooseTargetFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Try

            Me.SaveFileDialog1.Title = "Set the KML file destination..."
            Me.SaveFileDialog1.FileName = ""
            Me.SaveFileDialog1.Filter = "KML files (*.kml)|*.kml"

            Me.SaveFileDialog1.ShowDialog(Me)

            If Me.SaveFileDialog1.FileName <> "" Then
                _documentName = Me.SaveFileDialog1.FileName
                Me.TextBox3.Text = Me.SaveFileDialog1.FileName
            End If

            If _coordinatesFilePath <> "" And _documentName <> "" Then
                Me.Button6.Enabled = True
            End If


        Catch ex As Exception
            MessageBox.Show("An error ocurred. Possible reasons: the file is not compatible..." _
                            , "Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button1)
            Return
        End Try

    End Sub
End Class
