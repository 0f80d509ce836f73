''' <summary>
''' Checks the two coordinate conversions against each other and against fixed reference points.
''' Classwg2gs turns WGS84 longitude and latitude into grid eastings and northings, and
''' CoordinateConverter turns them back. Each result is unboxed with CDbl because the conversion
''' functions return Object.
''' </summary>
Public Class ConverterTests

    <Fact>
    Public Sub Wgs84ToGridAndBackReturnsTheInputAcrossTheZone()
        Dim toGrid As New wg2gs.Classwg2gs()
        Dim toGeo As New GridGeoConversion.CoordinateConverter()
        ' Five longitudes on both sides of the 24° central meridian, times three latitudes, give
        ' fifteen round trips. Each must come back within 1e-7 degrees.
        For Each lon As Double In {19.5, 22.0, 24.0, 26.5, 28.0}
            For Each lat As Double In {34.5, 37.0, 41.5}
                Dim x As Double = toGrid.xegsa(lon, lat)
                Dim y As Double = toGrid.yegsa(lon, lat)
                Assert.InRange(CDbl(toGeo.lonwgs(x, y)), lon - 0.0000001, lon + 0.0000001)
                Assert.InRange(CDbl(toGeo.latwgs(x, y)), lat - 0.0000001, lat + 0.0000001)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reference values from the Transverse Mercator projection with the same parameters:
    ''' 727448.910 E, 3897797.046 N is longitude 26.5, latitude 35.2; longitude 29, latitude 36
    ''' is 950668.847 E, 3995238.491 N.
    ''' </summary>
    <Fact>
    Public Sub KnownPointsConvertToTheirReferenceValues()
        Dim toGeo As New GridGeoConversion.CoordinateConverter()
        Assert.InRange(CDbl(toGeo.lonwgs(727448.91, 3897797.046)), 26.5 - 0.0000001, 26.5 + 0.0000001)
        Assert.InRange(CDbl(toGeo.latwgs(727448.91, 3897797.046)), 35.2 - 0.0000001, 35.2 + 0.0000001)
        Dim toGrid As New wg2gs.Classwg2gs()
        ' The grid side allows ±0.01 m around the reference value, while the geographic side above
        ' allows 1e-7 degrees.
        Assert.InRange(CDbl(toGrid.xegsa(29, 36)), 950668.837, 950668.857)
        Assert.InRange(CDbl(toGrid.yegsa(29, 36)), 3995238.481, 3995238.501)
    End Sub

End Class
