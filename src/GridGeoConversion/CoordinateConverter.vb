' Converts a transverse Mercator grid easting and northing to geographic latitude or longitude in
' degrees, after a fixed Cartesian shift. Each function runs the whole chain on its own: grid to
' footpoint latitude, series to latitude and longitude, those to X/Y/Z on the same ellipsoid, a
' constant translation, then back to angles. lonwgs returns only the longitude and latwgs only the
' latitude, so a caller needing both passes the same pair to each and the work is done twice. No
' state is shared between calls.
Imports System.Math

Public Class CoordinateConverter
    Function lonwgs(ByVal xegsanumber As Double, ByVal yegsanumber As Double)
        'X & Y are the Easting and Northing of the grid position.
        Dim semiMajor As Double = 6378137
        Dim nuLat As Double
        Dim semiMinor As Double = 6356752.3141
        'Semi-major and semi-minor axes of the ellipsoid.

        Dim cTerm, dTerm, thirdFlattening As Double
        Dim eccentricity As Double = 0.081819191
        Dim iteration As Integer
        Dim secondEccSq, footLat, centralMeridian As Double
        Dim coef1 As Double = 0.002518827
        Dim coef2 As Double = 3.70095E-06
        Dim coef3 As Double = 7.44781E-09
        Dim coef4 As Double = 1.7035999999999998E-11

        thirdFlattening = 0.00167922
        ' secondEccSq equals e²/(1 − e²): with e = 0.081819191, e² ≈ 0.0066944, and 0.0066944 /
        ' 0.9933056 ≈ 0.0067395.
        secondEccSq = 0.006739497
        'constants for calculating Lat and Lon values.

        Dim scaleFactor, latitude, wgsLat, prevLat, latDegrees, longitude, wgsLon, lonDegrees, meridianArc, mu, nu, latFactor, latTerm1, latTerm2, latTerm3, lonTerm1, lonTerm2, lonTerm3, rho, tanSq, cartX, shiftedX As Double
        ' The offset is the 500000 false easting minus the easting, so points east of the central
        ' meridian give a negative value; easting 600000 gives -100000.
        Dim eastOffset As Double = 500000 - xegsanumber
        Dim cartY, shiftedY As Double
        Dim northing As Double = yegsanumber

        scaleFactor = 0.9996
        'Scale factor on the central meridian.

        meridianArc = northing / scaleFactor
        'Preparing the M value

        mu = meridianArc / (semiMajor * (1 - (eccentricity ^ 2) / 4 - 3 * (eccentricity ^ 4) / 64 - 5 * (eccentricity ^ 6) / 256))

        ' The footpoint latitude comes from mu, which is the northing divided by the scale factor
        ' and the meridian-arc coefficient. A northing of 0 gives mu 0 and footLat 0, where every
        ' tangent term below vanishes and the latitude comes out 0.
        footLat = mu + coef1 * Sin(2 * mu) + coef2 * Sin(4 * mu) + coef3 * Sin(6 * mu) + coef4 * Sin(8 * mu)

        cTerm = secondEccSq * (Cos(footLat) ^ 2)

        tanSq = (Tan(footLat)) ^ 2

        rho = (semiMajor * (1 - (eccentricity) ^ 2)) / ((1 - ((eccentricity) ^ 2) * (Sin(footLat)) ^ 2) ^ 1.5)

        nu = semiMajor / (1 - ((eccentricity) ^ 2) * (Sin(footLat) ^ 2)) ^ 0.5

        'Preparing the D value

        dTerm = eastOffset / (nu * scaleFactor)

        ' Latitude uses the even powers 2, 4 and 6 of dTerm, scaled by nu·tan/rho. Longitude uses
        ' the odd powers 1, 3 and 5 divided by cos(footLat), which grows without bound as footLat
        ' nears 90 degrees.
        latFactor = nu * Tan(footLat) / rho

        latTerm1 = (dTerm ^ 2) / 2
        latTerm2 = (5 + 3 * tanSq + 10 * cTerm - 4 * (cTerm ^ 2) - 9 * secondEccSq) * (dTerm ^ 4) / 24
        latTerm3 = (61 + 90 * tanSq + 298 * cTerm + 45 * (tanSq ^ 2) - 3 * (cTerm ^ 2) - 252 * secondEccSq) * (dTerm ^ 6) / 720

        lonTerm1 = dTerm
        lonTerm2 = (1 + 2 * tanSq + cTerm) * (dTerm ^ 3) / 6
        lonTerm3 = (5 - 2 * cTerm + 28 * tanSq - 3 * (cTerm ^ 2) + 8 * secondEccSq + 24 * (tanSq ^ 2)) * (dTerm ^ 5) / 120

        'Preparing for longitude calculation

        centralMeridian = 48 * PI / 360

        latitude = footLat - latFactor * (latTerm1 - latTerm2 + latTerm3)

        ' centralMeridian is 48π/360 rad, which is 24 degrees. For easting 600000 at northing 0,
        ' dTerm ≈ -100000/(6378137×0.9996) ≈ -0.015685 and cos is 1, so longitude ≈ 0.418879 +
        ' 0.015684 ≈ 0.43456 rad, about 24.9 degrees.
        longitude = centralMeridian - (lonTerm1 - lonTerm2 + lonTerm3) / Cos(footLat)
        ' nuLat is the prime-vertical radius at the series latitude. It is used for the Cartesian
        ' conversion and, unchanged, inside the latitude loop below.
        nuLat = semiMajor / Sqrt(1 - (eccentricity ^ 2) * (Sin(latitude) ^ 2))

        'Cartesian coordinates and datum shift.

        cartX = nuLat * Cos(latitude) * Cos(longitude)
        cartY = nuLat * Cos(latitude) * Sin(longitude)
        ' Z uses (1 − e²)·nu·sin(lat) because the height above the ellipsoid is taken as zero.
        Dim cartZ As Double = (1 - (eccentricity ^ 2)) * nuLat * Sin(latitude)

        ' A fixed translation in metres is added to each axis, with no rotation or scale term, so
        ' the two datums differ by this shift alone.
        shiftedX = cartX - 199.723
        shiftedY = cartY + 74.03
        Dim shiftedZ As Double = cartZ + 246.018

        ' Atan of the ratio gives an angle between -90 and 90 degrees. A shiftedX of zero makes
        ' the ratio infinite, and Atan then returns ±π/2.
        wgsLon = Atan(shiftedY / shiftedX)

        prevLat = latitude
        ' Ten fixed passes start from the pre-shift latitude, and each feeds its result back
        ' through Sin(prevLat). There is no convergence test, so the pass count alone sets the
        ' precision.
        For iteration = 1 To 10
            wgsLat = Atan((shiftedZ + (eccentricity ^ 2) * nuLat * Sin(prevLat)) / Sqrt(shiftedX ^ 2 + shiftedY ^ 2))
            prevLat = wgsLat
        Next

        ' Radians become degrees by multiplying by 360/(2π), that is 180/π.
        lonDegrees = wgsLon * 360 / (PI * 2)
        latDegrees = wgsLat * 360 / (PI * 2)

        lonwgs = lonDegrees

    End Function

    ''' <summary>
    ''' latwgs repeats lonwgs line for line but returns the latitude. Any constant changed in only
    ''' one of them would make the latitude and longitude of one grid point disagree on the datum.
    ''' </summary>
    Function latwgs(ByVal xegsanumber As Double, ByVal yegsanumber As Double)
        'X & Y are the Easting and Northing of the grid position.
        Dim semiMajor As Double = 6378137
        Dim nuLat As Double
        Dim semiMinor As Double = 6356752.3141
        'Semi-major and semi-minor axes of the ellipsoid.

        Dim cTerm, dTerm, thirdFlattening As Double
        Dim eccentricity As Double = 0.081819191
        Dim iteration As Integer
        Dim secondEccSq, footLat, centralMeridian As Double
        Dim coef1 As Double = 0.002518827
        Dim coef2 As Double = 3.70095E-06
        Dim coef3 As Double = 7.44781E-09
        Dim coef4 As Double = 1.7035999999999998E-11

        thirdFlattening = 0.00167922
        secondEccSq = 0.006739497
        'constants for calculating Lat and Lon values.

        Dim scaleFactor, latitude, wgsLat, prevLat, latDegrees, longitude, wgsLon, lonDegrees, meridianArc, mu, nu, latFactor, latTerm1, latTerm2, latTerm3, lonTerm1, lonTerm2, lonTerm3, rho, tanSq, cartX, shiftedX As Double
        Dim eastOffset As Double = 500000 - xegsanumber
        Dim cartY, shiftedY As Double
        Dim northing As Double = yegsanumber

        scaleFactor = 0.9996
        'Scale factor on the central meridian.

        meridianArc = northing / scaleFactor
        'Preparing the M value

        mu = meridianArc / (semiMajor * (1 - (eccentricity ^ 2) / 4 - 3 * (eccentricity ^ 4) / 64 - 5 * (eccentricity ^ 6) / 256))

        footLat = mu + coef1 * Sin(2 * mu) + coef2 * Sin(4 * mu) + coef3 * Sin(6 * mu) + coef4 * Sin(8 * mu)

        cTerm = secondEccSq * (Cos(footLat) ^ 2)

        tanSq = (Tan(footLat)) ^ 2

        rho = (semiMajor * (1 - (eccentricity) ^ 2)) / ((1 - ((eccentricity) ^ 2) * (Sin(footLat)) ^ 2) ^ 1.5)

        nu = semiMajor / (1 - ((eccentricity) ^ 2) * (Sin(footLat) ^ 2)) ^ 0.5

        'Preparing the D value

        dTerm = eastOffset / (nu * scaleFactor)

        latFactor = nu * Tan(footLat) / rho

        latTerm1 = (dTerm ^ 2) / 2
        latTerm2 = (5 + 3 * tanSq + 10 * cTerm - 4 * (cTerm ^ 2) - 9 * secondEccSq) * (dTerm ^ 4) / 24
        latTerm3 = (61 + 90 * tanSq + 298 * cTerm + 45 * (tanSq ^ 2) - 3 * (cTerm ^ 2) - 252 * secondEccSq) * (dTerm ^ 6) / 720

        lonTerm1 = dTerm
        lonTerm2 = (1 + 2 * tanSq + cTerm) * (dTerm ^ 3) / 6
        lonTerm3 = (5 - 2 * cTerm + 28 * tanSq - 3 * (cTerm ^ 2) + 8 * secondEccSq + 24 * (tanSq ^ 2)) * (dTerm ^ 5) / 120

        'Preparing for longitude calculation

        centralMeridian = 48 * PI / 360

        latitude = footLat - latFactor * (latTerm1 - latTerm2 + latTerm3)

        longitude = centralMeridian - (lonTerm1 - lonTerm2 + lonTerm3) / Cos(footLat)
        nuLat = semiMajor / Sqrt(1 - (eccentricity ^ 2) * (Sin(latitude) ^ 2))

        'Cartesian coordinates and datum shift.

        cartX = nuLat * Cos(latitude) * Cos(longitude)
        cartY = nuLat * Cos(latitude) * Sin(longitude)
        Dim cartZ As Double = (1 - (eccentricity ^ 2)) * nuLat * Sin(latitude)

        shiftedX = cartX - 199.723
        shiftedY = cartY + 74.03
        Dim shiftedZ As Double = cartZ + 246.018

        wgsLon = Atan(shiftedY / shiftedX)

        prevLat = latitude
        ' As in lonwgs, the result depends on the series latitude as the starting value, on nuLat
        ' from that same latitude, and on exactly ten passes.
        For iteration = 1 To 10
            wgsLat = Atan((shiftedZ + (eccentricity ^ 2) * nuLat * Sin(prevLat)) / Sqrt(shiftedX ^ 2 + shiftedY ^ 2))
            prevLat = wgsLat
        Next

        lonDegrees = wgsLon * 360 / (PI * 2)
        latDegrees = wgsLat * 360 / (PI * 2)

        ' The latitude is positive north, since a northing of 0 gives 0 and a larger northing
        ' raises mu and so the footpoint latitude.
        latwgs = latDegrees

    End Function

End Class
