' Keeps the startup splash screen on screen for at least three seconds.
Namespace My
	Partial Class MyApplication

		Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean

			' 3000 milliseconds; set before the base call so startup applies it.
			MinimumSplashScreenDisplayTime = 3000
			Return MyBase.OnInitialize(commandLineArgs)

		End Function

	End Class
End Namespace
