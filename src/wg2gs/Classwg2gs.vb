' Converts WGS84 longitude and latitude in degrees into metric grid coordinates, using a fixed
' datum shift and then a transverse Mercator series. Each function runs the same steps on its own:
' degrees to radians, geodetic to geocentric Cartesian on the WGS84 ellipsoid at zero height, a
' fixed three-axis translation, an iterated return to geodetic latitude, and finally the
' projection series. xegsa returns the easting and yegsa the northing, so a caller needs both
' calls with the same arguments to get one point. Nothing is kept between calls.
Option Strict Off
Option Explicit On
''' <summary>
''' Holds no fields; it only groups the two conversion functions, so one instance can be reused for
''' any number of points.
''' </summary>
Public Class Classwg2gs

    ''' <summary>
    ''' Returns the easting RQ; with no declared return type and Option Strict Off, the result comes
    ''' back as an Object holding a Double.
    ''' </summary>
    Function xegsa(ByVal lonwgs As Double, ByVal latwgs As Double)
        Dim AL As Double
        Dim V5 As Double
        Dim A1 As Integer
        Dim NA As Double
        Dim AQ As Double
        Dim N As Double
        Dim H0 As Double
        Dim B1 As Double
        Dim ETA As Double
        Dim EPS2 As Double
        Dim YX As Double
        Dim E1 As Double
        Dim ES As Double
        Dim E2 As Double
        Dim AF As Double
        Dim M0 As Double
        Dim AH As Integer
        Dim N5 As Double
        Dim V4 As Double
        Dim LATB As Double
        Dim L0 As Double
        Dim XGSA As Double
        Dim LONB As Double
        Dim M As Double
        Dim AM As Double
        Dim A0 As Double
        Dim A2 As Double
        Dim A4 As Double
        Dim T As Double
        Dim DX As Double
        Dim V1 As Double
        Dim V2 As Double
        Dim AX As Double
        Dim FE As Double
        Dim RQ As Double
        Dim BG As Double
        Dim V7 As Double
        Dim V8 As Double
        Dim BX As Double
        Dim UP As Double
        Dim NQ As Double
        Dim BF As Double

        ' Degrees to radians; for example, 90 becomes π/2.
        LONB = 2 * System.Math.PI * lonwgs / 360
        LATB = 2 * System.Math.PI * latwgs / 360

        ' *******  BESTIMMUNG DER TRANSFORMATIONSPARAMETER  *******

        'ELLIPSOIDISCHE KOORDINATEN UMGERECHNET IN KARTEZIAN KOORDINATEN
        AQ = 6378137.0#
        YX = 0.0066943799
        Dim AD As Double
        ' Prime vertical radius of curvature at the input latitude; at the equator the sine is 0,
        ' so AD equals AQ exactly.
        AD = AQ / System.Math.Sqrt(1 - YX * System.Math.Pow(System.Math.Sin(LATB), 2))

        ' Geocentric X, Y and Z for a point on the ellipsoid surface; no height enters, so every
        ' input is treated as height zero. For lon 0 and lat 0 this gives X = 6378137, Y = 0 and Z
        ' = 0.
        V5 = AD * System.Math.Cos(LATB) * System.Math.Cos(LONB)
        BG = AD * System.Math.Cos(LATB) * System.Math.Sin(LONB)
        NQ = (1 - YX) * AD * System.Math.Sin(LATB)

        ' ********* VERSCHIEBUNG *******

        AX = V5 + 199.723
        BX = BG - 74.03
        BF = NQ - 246.018

        ' ************ NQ = YK , BG = XK : *******

        NA = 6378137.0#
        E1 = 0.00669438
        E2 = 0.006739497
        H0 = NA / System.Math.Sqrt(1 - E1 * System.Math.Pow((System.Math.Sin(LATB)), 2))
        ' Longitude after the shift; Atan of the ratio keeps it between -π/2 and π/2, and in the
        ' example it is about -1.16e-5 rad.
        XGSA = System.Math.Atan(BX / AX)
        ' Starting latitude from the Z to equatorial-distance ratio scaled by (1 + E2), refined by
        ' the loop below.
        DX = System.Math.Atan((BF) * (1 + E2) / System.Math.Sqrt(System.Math.Pow(AX, 2) + System.Math.Pow(BX, 2)))
        V4 = DX
        AH = 1

        ' Fixed-point refinement of latitude; the body runs exactly ten times, because AH starts
        ' at 1 and the test allows values up to 10.
        Do
            V4 = System.Math.Atan(((BF) + E1 * H0 * System.Math.Sin(V4)) / System.Math.Sqrt(System.Math.Pow(AX, 2) + System.Math.Pow(BX, 2)))
            AH = AH + 1
        Loop While AH <= 10

        ' fehlender Maßstab
        M0 = 0

        ' ******  ERMITTLUNG DER METRISCHEN KOORDINATEN  *******
        L0 = 0.41887902
        ' L0 is subtracted from the shifted longitude in AL, FE is added to the easting, and N5
        ' scales both the easting and the northing.
        FE = 500000
        N5 = 0.9996
        A1 = 6378137
        B1 = 6356752.314140356
        AF = 0.00335281068118232
        ' ES is the first eccentricity squared, taken from the flattening AF; EPS2 is the second
        ' eccentricity squared, taken from the semi-axes A1 and B1.
        ES = 2 * AF - System.Math.Pow(AF, 2)
        EPS2 = (System.Math.Pow(A1, 2) - System.Math.Pow(B1, 2)) / System.Math.Pow(B1, 2)

        ' ******** VORBESTIMMUNG FUER GAUSS-KRUEGER-KOORDINATEN:

        T = System.Math.Pow(System.Math.Tan(V4), 2)
        ETA = EPS2 * System.Math.Pow(System.Math.Cos(V4), 2)
        AL = System.Math.Cos(V4) * (XGSA - L0)
        N = A1 / System.Math.Sqrt(1 - E1 * System.Math.Pow(System.Math.Sin(V4), 2))
        ' AM through A4 are the terms of the meridian arc series; M, their sum times A1, is the
        ' distance along the meridian from the equator to latitude V4, and it is 0 when V4 is 0.
        AM = (1 - ES / 4 - 3 * System.Math.Pow(ES, 2) / 64 - 5 * System.Math.Pow(ES, 3) / 256) * V4
        A0 = -(3 * ES / 8 + 3 * System.Math.Pow(ES, 2) / 32 + 45 * System.Math.Pow(ES, 3) / 1024) * System.Math.Sin(2 * V4)
        A2 = (15 * System.Math.Pow(ES, 2) / 256 + 45 * System.Math.Pow(ES, 3) / 1024) * System.Math.Sin(4 * V4)
        A4 = -(35 * System.Math.Pow(ES, 3) / 3072) * System.Math.Sin(6 * V4)
        M = (AM + A0 + A2 + A4) * A1
        ' V1 and V2 are the odd-power terms in AL for the easting; a point on the L0 meridian has
        ' AL = 0, so RQ comes out exactly FE.
        V1 = AL + (1 - T + ETA) * System.Math.Pow(AL, 3) / 6
        V2 = (5 - 18 * T + System.Math.Pow(T, 2) + 72 * ETA - 58 * EPS2) * System.Math.Pow(AL, 5) / 120
        RQ = FE + N5 * N * (V1 + V2)
        ' V7 and V8 are the even-power terms for the northing; UP is also computed here, but only
        ' yegsa returns it.
        V7 = System.Math.Pow(AL, 2) / 2 + (5 - T + 9 * ETA + 4 * System.Math.Pow(ETA, 2)) * System.Math.Pow(AL, 4) / 24
        V8 = (61 - 58 * T + System.Math.Pow(T, 2) + 600 * ETA - 330 * EPS2) * System.Math.Pow(AL, 6) / 720
        UP = N5 * (M + N * System.Math.Tan(V4) * (V7 + V8))

        Return RQ

    End Function

    ''' <summary>
    ''' Repeats every step of xegsa on the same inputs and returns the northing UP instead; any
    ''' change to constants or formulas must be made in both functions, or the two coordinates of a
    ''' point will no longer match.
    ''' </summary>
    Function yegsa(ByVal lonwgs As Double, ByVal latwgs As Double)
        Dim AL As Double
        Dim V5 As Double
        Dim A1 As Integer
        Dim NA As Double
        Dim AQ As Double
        Dim N As Double
        Dim H0 As Double
        Dim B1 As Double
        Dim ETA As Double
        Dim EPS2 As Double
        Dim YX As Double
        Dim E1 As Double
        Dim ES As Double
        Dim E2 As Double
        Dim AF As Double
        Dim M0 As Double
        Dim AH As Integer
        Dim N5 As Double
        Dim V4 As Double
        Dim LATB As Double
        Dim L0 As Double
        Dim XGSA As Double
        Dim LONB As Double
        Dim M As Double
        Dim AM As Double
        Dim A0 As Double
        Dim A2 As Double
        Dim A4 As Double
        Dim T As Double
        Dim DX As Double
        Dim V1 As Double
        Dim V2 As Double
        Dim AX As Double
        Dim FE As Double
        Dim RQ As Double
        Dim BG As Double
        Dim V7 As Double
        Dim V8 As Double
        Dim BX As Double
        Dim UP As Double
        Dim NQ As Double
        Dim BF As Double
        Dim AD As Double

        LONB = 2 * System.Math.PI * lonwgs / 360
        LATB = 2 * System.Math.PI * latwgs / 360

        ' *******  BESTIMMUNG DER TRANSFORMATIONSPARAMETER  *******

        'ELLIPSOIDISCHE KOORDINATEN UMGERECHNET IN KARTEZIAN KOORDINATEN
        AQ = 6378137.0#
        YX = 0.0066943799
        AD = AQ / System.Math.Sqrt(1 - YX * System.Math.Pow(System.Math.Sin(LATB), 2))

        V5 = AD * System.Math.Cos(LATB) * System.Math.Cos(LONB)
        BG = AD * System.Math.Cos(LATB) * System.Math.Sin(LONB)
        NQ = (1 - YX) * AD * System.Math.Sin(LATB)

        ' ********* VERSCHIEBUNG *******

        AX = V5 + 199.723
        BX = BG - 74.03
        BF = NQ - 246.018

        ' ************ NQ = YK , BG = XK : *******

        NA = 6378137.0#
        E1 = 0.00669438
        E2 = 0.006739497
        H0 = NA / System.Math.Sqrt(1 - E1 * System.Math.Pow((System.Math.Sin(LATB)), 2))
        XGSA = System.Math.Atan(BX / AX)
        DX = System.Math.Atan((BF) * (1 + E2) / System.Math.Sqrt(System.Math.Pow(AX, 2) + System.Math.Pow(BX, 2)))
        V4 = DX
        AH = 1

        Do
            V4 = System.Math.Atan(((BF) + E1 * H0 * System.Math.Sin(V4)) / System.Math.Sqrt(System.Math.Pow(AX, 2) + System.Math.Pow(BX, 2)))
            AH = AH + 1
        Loop While AH <= 10

        ' fehlender Maßstab
        M0 = 0

        ' ******  ERMITTLUNG DER METRISCHEN KOORDINATEN  *******
        L0 = 0.41887902
        FE = 500000
        N5 = 0.9996
        A1 = 6378137
        B1 = 6356752.314140356
        AF = 0.00335281068118232
        ES = 2 * AF - System.Math.Pow(AF, 2)
        EPS2 = (System.Math.Pow(A1, 2) - System.Math.Pow(B1, 2)) / System.Math.Pow(B1, 2)

        ' ******** VORBESTIMMUNG FUER GAUSS-KRUEGER-KOORDINATEN:

        T = System.Math.Pow(System.Math.Tan(V4), 2)
        ETA = EPS2 * System.Math.Pow(System.Math.Cos(V4), 2)
        AL = System.Math.Cos(V4) * (XGSA - L0)
        N = A1 / System.Math.Sqrt(1 - E1 * System.Math.Pow(System.Math.Sin(V4), 2))
        AM = (1 - ES / 4 - 3 * System.Math.Pow(ES, 2) / 64 - 5 * System.Math.Pow(ES, 3) / 256) * V4
        A0 = -(3 * ES / 8 + 3 * System.Math.Pow(ES, 2) / 32 + 45 * System.Math.Pow(ES, 3) / 1024) * System.Math.Sin(2 * V4)
        A2 = (15 * System.Math.Pow(ES, 2) / 256 + 45 * System.Math.Pow(ES, 3) / 1024) * System.Math.Sin(4 * V4)
        A4 = -(35 * System.Math.Pow(ES, 3) / 3072) * System.Math.Sin(6 * V4)
        M = (AM + A0 + A2 + A4) * A1
        V1 = AL + (1 - T + ETA) * System.Math.Pow(AL, 3) / 6
        V2 = (5 - 18 * T + System.Math.Pow(T, 2) + 72 * ETA - 58 * EPS2) * System.Math.Pow(AL, 5) / 120
        RQ = FE + N5 * N * (V1 + V2)
        V7 = System.Math.Pow(AL, 2) / 2 + (5 - T + 9 * ETA + 4 * System.Math.Pow(ETA, 2)) * System.Math.Pow(AL, 4) / 24
        V8 = (61 - 58 * T + System.Math.Pow(T, 2) + 600 * ETA - 330 * EPS2) * System.Math.Pow(AL, 6) / 720
        UP = N5 * (M + N * System.Math.Tan(V4) * (V7 + V8))

        ' UP is N5 times the meridian arc plus the AL terms, which scale with Tan(V4); near the
        ' equator both parts are close to zero, and south of it they turn negative.
        Return UP

    End Function

End Class
