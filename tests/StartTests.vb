''' <summary>
''' Builds the application as the program does and checks that the splash step creates a
''' Form_splash. It then checks Form1's start-up defaults: Button8 disabled, Panel1 hidden,
''' clampToGround altitude mode and tessellation on.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheSplashThenLoadsForm1WithItsDefaults()
        Assert.IsType(Of Form_splash)(Ui.Application("OnCreateSplashScreen").SplashScreen)
        Dim form As Form1 = Ui.Start()
        Try
            Assert.False(form.Button8.Enabled)
            Assert.False(form.Panel1.Visible)
            Assert.True(form.RadioButton1.Checked)
            Assert.Equal("clampToGround", Ui.Field(form, "AltitudeMode"))
            Assert.True(form.CheckBox6.Checked)
            Assert.Equal(1, Ui.Field(form, "Tessellate"))
        Finally
            form.Dispose()
        End Try
    End Sub

End Class
