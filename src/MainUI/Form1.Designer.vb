<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NumericUpDown_dx = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NumericUpDown_dy = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.RadioButton14 = New System.Windows.Forms.RadioButton()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ConversionWorker = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.AutoSize = True
        Me.Label1.Text = "DXF file:"
        Me.Label1.Name = "Label1"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(75, 12)
        Me.TextBox1.Size = New System.Drawing.Size(270, 20)
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Name = "TextBox1"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(352, 10)
        Me.Button3.Size = New System.Drawing.Size(100, 25)
        Me.Button3.Text = "Open DXF..."
        Me.Button3.Name = "Button3"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 46)
        Me.Label2.AutoSize = True
        Me.Label2.Text = "KML file:"
        Me.Label2.Name = "Label2"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(75, 43)
        Me.TextBox2.Size = New System.Drawing.Size(270, 20)
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Name = "TextBox2"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(352, 41)
        Me.Button5.Size = New System.Drawing.Size(100, 25)
        Me.Button5.Text = "Save KML as..."
        Me.Button5.Name = "Button5"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(12, 75)
        Me.GroupBox2.Size = New System.Drawing.Size(215, 140)
        Me.GroupBox2.Text = "Convert"
        Me.GroupBox2.Name = "GroupBox2"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(10, 20)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.Text = "Points"
        Me.CheckBox1.Name = "CheckBox1"
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(10, 42)
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.Text = "Polylines"
        Me.CheckBox2.Name = "CheckBox2"
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(10, 64)
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.Text = "Lines"
        Me.CheckBox3.Name = "CheckBox3"
        Me.GroupBox2.Controls.Add(Me.CheckBox3)
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(10, 86)
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Checked = True
        Me.CheckBox4.Text = "Texts"
        Me.CheckBox4.Name = "CheckBox4"
        Me.GroupBox2.Controls.Add(Me.CheckBox4)
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(10, 108)
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Checked = True
        Me.CheckBox5.Text = "Multiline texts"
        Me.CheckBox5.Name = "CheckBox5"
        Me.GroupBox2.Controls.Add(Me.CheckBox5)
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(237, 75)
        Me.GroupBox1.Size = New System.Drawing.Size(215, 140)
        Me.GroupBox1.Text = "Altitude mode"
        Me.GroupBox1.Name = "GroupBox1"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Text = "Clamp to ground"
        Me.RadioButton1.Name = "RadioButton1"
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(10, 42)
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Text = "Absolute"
        Me.RadioButton2.Name = "RadioButton2"
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(10, 64)
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Text = "Relative to ground"
        Me.RadioButton3.Name = "RadioButton3"
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(10, 100)
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Text = "Tessellate (clamp to ground)"
        Me.CheckBox6.Name = "CheckBox6"
        Me.GroupBox1.Controls.Add(Me.CheckBox6)
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(12, 220)
        Me.GroupBox3.Size = New System.Drawing.Size(215, 95)
        Me.GroupBox3.Text = "Text height"
        Me.GroupBox3.Name = "GroupBox3"
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Checked = True
        Me.RadioButton4.Text = "Each text's own height"
        Me.RadioButton4.Name = "RadioButton4"
        Me.GroupBox3.Controls.Add(Me.RadioButton4)
        '
        'RadioButton5
        '
        Me.RadioButton5.Location = New System.Drawing.Point(10, 47)
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Text = "Fixed:"
        Me.RadioButton5.Name = "RadioButton5"
        Me.GroupBox3.Controls.Add(Me.RadioButton5)
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(100, 46)
        Me.NumericUpDown1.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown1.DecimalPlaces = 1
        Me.NumericUpDown1.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Enabled = False
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.GroupBox3.Controls.Add(Me.NumericUpDown1)
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(237, 220)
        Me.GroupBox4.Size = New System.Drawing.Size(215, 95)
        Me.GroupBox4.Text = "Style"
        Me.GroupBox4.Name = "GroupBox4"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 25)
        Me.Label5.AutoSize = True
        Me.Label5.Text = "Icon scale:"
        Me.Label5.Name = "Label5"
        Me.GroupBox4.Controls.Add(Me.Label5)
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(100, 22)
        Me.NumericUpDown2.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown2.DecimalPlaces = 1
        Me.NumericUpDown2.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.GroupBox4.Controls.Add(Me.NumericUpDown2)
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 58)
        Me.Label6.AutoSize = True
        Me.Label6.Text = "Line width:"
        Me.Label6.Name = "Label6"
        Me.GroupBox4.Controls.Add(Me.Label6)
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.Location = New System.Drawing.Point(100, 55)
        Me.NumericUpDown3.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown3.DecimalPlaces = 1
        Me.NumericUpDown3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.GroupBox4.Controls.Add(Me.NumericUpDown3)
        '
        'GroupBox13
        '
        Me.GroupBox13.Location = New System.Drawing.Point(12, 320)
        Me.GroupBox13.Size = New System.Drawing.Size(440, 55)
        Me.GroupBox13.Text = "Offset (metres)"
        Me.GroupBox13.Name = "GroupBox13"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(10, 25)
        Me.Label9.AutoSize = True
        Me.Label9.Text = "dx:"
        Me.Label9.Name = "Label9"
        Me.GroupBox13.Controls.Add(Me.Label9)
        '
        'NumericUpDown_dx
        '
        Me.NumericUpDown_dx.Location = New System.Drawing.Point(40, 22)
        Me.NumericUpDown_dx.Size = New System.Drawing.Size(150, 20)
        Me.NumericUpDown_dx.DecimalPlaces = 3
        Me.NumericUpDown_dx.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_dx.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.NumericUpDown_dx.Name = "NumericUpDown_dx"
        Me.GroupBox13.Controls.Add(Me.NumericUpDown_dx)
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(220, 25)
        Me.Label10.AutoSize = True
        Me.Label10.Text = "dy:"
        Me.Label10.Name = "Label10"
        Me.GroupBox13.Controls.Add(Me.Label10)
        '
        'NumericUpDown_dy
        '
        Me.NumericUpDown_dy.Location = New System.Drawing.Point(250, 22)
        Me.NumericUpDown_dy.Size = New System.Drawing.Size(150, 20)
        Me.NumericUpDown_dy.DecimalPlaces = 3
        Me.NumericUpDown_dy.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDown_dy.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.NumericUpDown_dy.Name = "NumericUpDown_dy"
        Me.GroupBox13.Controls.Add(Me.NumericUpDown_dy)
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(12, 380)
        Me.GroupBox5.Size = New System.Drawing.Size(440, 95)
        Me.GroupBox5.Text = "Point unit (click one)"
        Me.GroupBox5.Name = "GroupBox5"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(15, 20)
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Name = "PictureBox1"
        Me.GroupBox5.Controls.Add(Me.PictureBox1)
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(15, 72)
        Me.Label11.AutoSize = True
        Me.Label11.Text = "Unit 1"
        Me.Label11.Name = "Label11"
        Me.GroupBox5.Controls.Add(Me.Label11)
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(120, 20)
        Me.PictureBox2.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Name = "PictureBox2"
        Me.GroupBox5.Controls.Add(Me.PictureBox2)
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(120, 72)
        Me.Label12.AutoSize = True
        Me.Label12.Text = "Unit 2"
        Me.Label12.Name = "Label12"
        Me.GroupBox5.Controls.Add(Me.Label12)
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(225, 20)
        Me.PictureBox3.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Name = "PictureBox3"
        Me.GroupBox5.Controls.Add(Me.PictureBox3)
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(225, 72)
        Me.Label13.AutoSize = True
        Me.Label13.Text = "Unit 3"
        Me.Label13.Name = "Label13"
        Me.GroupBox5.Controls.Add(Me.Label13)
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(330, 20)
        Me.PictureBox4.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Name = "PictureBox4"
        Me.GroupBox5.Controls.Add(Me.PictureBox4)
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(330, 72)
        Me.Label14.AutoSize = True
        Me.Label14.Text = "Unit 4"
        Me.Label14.Name = "Label14"
        Me.GroupBox5.Controls.Add(Me.Label14)
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(12, 485)
        Me.Button8.Size = New System.Drawing.Size(180, 30)
        Me.Button8.Text = "Convert DXF to KML"
        Me.Button8.Name = "Button8"
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(200, 480)
        Me.Panel1.Size = New System.Drawing.Size(252, 40)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Name = "Panel1"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(5, 12)
        Me.Label4.Size = New System.Drawing.Size(155, 20)
        Me.Label4.Name = "Label4"
        Me.Panel1.Controls.Add(Me.Label4)
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(165, 6)
        Me.Button9.Size = New System.Drawing.Size(80, 25)
        Me.Button9.Text = "Cancel"
        Me.Button9.Name = "Button9"
        Me.Panel1.Controls.Add(Me.Button9)
        '
        'GroupBox8
        '
        Me.GroupBox8.Location = New System.Drawing.Point(470, 12)
        Me.GroupBox8.Size = New System.Drawing.Size(378, 315)
        Me.GroupBox8.Text = "Grid point file to KML"
        Me.GroupBox8.Name = "GroupBox8"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 25)
        Me.Label3.AutoSize = True
        Me.Label3.Text = "Point file:"
        Me.Label3.Name = "Label3"
        Me.GroupBox8.Controls.Add(Me.Label3)
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(75, 22)
        Me.TextBox4.Size = New System.Drawing.Size(200, 20)
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Name = "TextBox4"
        Me.GroupBox8.Controls.Add(Me.TextBox4)
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(282, 20)
        Me.Button4.Size = New System.Drawing.Size(88, 25)
        Me.Button4.Text = "Open..."
        Me.Button4.Name = "Button4"
        Me.GroupBox8.Controls.Add(Me.Button4)
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(10, 56)
        Me.Label8.AutoSize = True
        Me.Label8.Text = "KML file:"
        Me.Label8.Name = "Label8"
        Me.GroupBox8.Controls.Add(Me.Label8)
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(75, 53)
        Me.TextBox3.Size = New System.Drawing.Size(200, 20)
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Name = "TextBox3"
        Me.GroupBox8.Controls.Add(Me.TextBox3)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(282, 51)
        Me.Button2.Size = New System.Drawing.Size(88, 25)
        Me.Button2.Text = "Save as..."
        Me.Button2.Name = "Button2"
        Me.GroupBox8.Controls.Add(Me.Button2)
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(10, 85)
        Me.GroupBox6.Size = New System.Drawing.Size(358, 75)
        Me.GroupBox6.Text = "Field separator"
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox8.Controls.Add(Me.GroupBox6)
        '
        'RadioButton10
        '
        Me.RadioButton10.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Text = "ΒΑΡΗ"
        Me.RadioButton10.Name = "RadioButton10"
        Me.GroupBox6.Controls.Add(Me.RadioButton10)
        '
        'RadioButton11
        '
        Me.RadioButton11.Location = New System.Drawing.Point(120, 20)
        Me.RadioButton11.AutoSize = True
        Me.RadioButton11.Text = "ΕΛΑΦΡΗ"
        Me.RadioButton11.Name = "RadioButton11"
        Me.GroupBox6.Controls.Add(Me.RadioButton11)
        '
        'RadioButton9
        '
        Me.RadioButton9.Location = New System.Drawing.Point(10, 45)
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Text = "Other:"
        Me.RadioButton9.Name = "RadioButton9"
        Me.GroupBox6.Controls.Add(Me.RadioButton9)
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(90, 44)
        Me.TextBox5.Size = New System.Drawing.Size(60, 20)
        Me.TextBox5.Name = "TextBox5"
        Me.GroupBox6.Controls.Add(Me.TextBox5)
        '
        'GroupBox7
        '
        Me.GroupBox7.Location = New System.Drawing.Point(10, 165)
        Me.GroupBox7.Size = New System.Drawing.Size(358, 100)
        Me.GroupBox7.Text = "Columns"
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox8.Controls.Add(Me.GroupBox7)
        '
        'RadioButton12
        '
        Me.RadioButton12.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton12.AutoSize = True
        Me.RadioButton12.Text = "5: name, X, Y, Z, code"
        Me.RadioButton12.Name = "RadioButton12"
        Me.GroupBox7.Controls.Add(Me.RadioButton12)
        '
        'RadioButton13
        '
        Me.RadioButton13.Location = New System.Drawing.Point(10, 45)
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.Text = "4: name, X, Y, Z"
        Me.RadioButton13.Name = "RadioButton13"
        Me.GroupBox7.Controls.Add(Me.RadioButton13)
        '
        'RadioButton14
        '
        Me.RadioButton14.Location = New System.Drawing.Point(10, 70)
        Me.RadioButton14.AutoSize = True
        Me.RadioButton14.Text = "3: name, X, Y"
        Me.RadioButton14.Name = "RadioButton14"
        Me.GroupBox7.Controls.Add(Me.RadioButton14)
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(10, 275)
        Me.Button6.Size = New System.Drawing.Size(200, 30)
        Me.Button6.Enabled = False
        Me.Button6.Text = "Convert points to KML"
        Me.Button6.Name = "Button6"
        Me.GroupBox8.Controls.Add(Me.Button6)
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(470, 340)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Text = "Mail to support"
        Me.LinkLabel1.Name = "LinkLabel1"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Location = New System.Drawing.Point(470, 365)
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Text = "Forum"
        Me.LinkLabel2.Name = "LinkLabel2"
        '
        'LinkLabel3
        '
        Me.LinkLabel3.Location = New System.Drawing.Point(470, 390)
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Text = "How to view the KML (viewdxf.htm)"
        Me.LinkLabel3.Name = "LinkLabel3"
        '
        'LinkLabel4
        '
        Me.LinkLabel4.Location = New System.Drawing.Point(470, 415)
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Text = "Check for update"
        Me.LinkLabel4.Name = "LinkLabel4"
        '
        'PictureBox9
        '
        Me.PictureBox9.Location = New System.Drawing.Point(700, 345)
        Me.PictureBox9.Size = New System.Drawing.Size(40, 40)
        Me.PictureBox9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox9.Name = "PictureBox9"
        '
        'PictureBox10
        '
        Me.PictureBox10.Location = New System.Drawing.Point(750, 345)
        Me.PictureBox10.Size = New System.Drawing.Size(40, 40)
        Me.PictureBox10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox10.Name = "PictureBox10"
        '
        'PictureBox11
        '
        Me.PictureBox11.Location = New System.Drawing.Point(800, 345)
        Me.PictureBox11.Size = New System.Drawing.Size(40, 40)
        Me.PictureBox11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox11.Name = "PictureBox11"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 530)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox13)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.LinkLabel3)
        Me.Controls.Add(Me.LinkLabel4)
        Me.Controls.Add(Me.PictureBox9)
        Me.Controls.Add(Me.PictureBox10)
        Me.Controls.Add(Me.PictureBox11)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "DXF and grid points to KML"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
