' Computes rise and set times for the sun and moon, including three twilight depths. It also
' computes local solar noon, the new and full moons that fall in a given month, and a moon-phase
' angle for a day. Rise and set come from sampling the sine of altitude every hour with
' low-precision sun and moon positions, then fitting a parabola through each three-sample window
' to locate threshold crossings. Solar noon follows a separate chain that converts the date to
' Julian centuries and corrects by the equation of time. TimeZone, DST and ReturnUTC shift the
' hours returned, and GetMoonPhase reads a day count that SetMoonPhaseMonthYear must store first.
Option Compare Text

Public Class clsEphemeris

#Region "Member Variables"

    ''' <summary>
    ''' Pi as four times the arctangent of 1; every degree/radian conversion and 2-pi factor uses
    ''' this field.
    ''' </summary>
    Private m_dPI As Double = 4 * Math.Atan(1) '3.14159265358979
    Private m_dtPhaseDate As DateTime
    ''' <summary>
    ''' Day count written by the SetMoonPhaseMonthYear setter and read by GetMoonPhase; it stays 0
    ''' until the setter runs.
    ''' </summary>
    Private m_dMoonPhaseRefDays As Double
    Private m_bDST As Boolean
    Private m_dTimeZone As Double
    Private m_bReturnUTC As Boolean

#End Region

#Region "Private Sub Functions.."


    ''' <summary>
    ''' Converts a modified Julian date and an east-positive longitude in degrees to local sidereal
    ''' time in hours: the sidereal angle wrapped by Range, plus longitude, divided by 15 degrees
    ''' per hour.
    ''' </summary>
    Private Function lmst(ByVal dJulDate As Double, ByVal dLon As Double) As Double '   Returns Local Mean Sidereal Time in HOURS from Julian time and Longitude

        Dim T As Double '       Time
        Dim lst As Double '     Local Sidereal Time
        Dim st As Double '  Sidereal Time

        ' Julian centuries from MJD 51544.5, the J2000.0 epoch that the polynomial terms use as
        ' their origin.
        T = (dJulDate - 51544.5) / 36525
        st = Me.Range(280.46061837 + 360.98564736629 * (dJulDate - 51544.5) + 0.000387933 * T * T - (T * T * T / 38710000))
        ' Longitude is added after wrapping, so the result can exceed 24 (sidereal 350 degrees
        ' plus 20 east gives 24.67 hours); SinAlt only takes the cosine of the hour angle, so the
        ' extra turn cancels.
        lst = (st + dLon) / 15
        Return lst

    End Function

    ''' <summary>
    ''' Wraps degrees into [0, 360) using Int, which rounds down: -30 gives z = -0.0833, Int(z) = -1
    ''' and a result of 330; 725 gives 5; an exact multiple of 360 gives 0.
    ''' </summary>
    Private Function Range(ByVal X As Double) As Double '  Returns an angle in degrees in the range 0<Range<360 

        Dim y As Double
        Dim z As Double
        z = X / 360.0
        y = 360 * (z - Int(z))
        If y < 0 Then y = y + 360
        Return y

    End Function

    ''' <summary>
    ''' Low-precision lunar position for t in Julian centuries from J2000.0, returning declination
    ''' in degrees and right ascension in hours within [0, 24).
    ''' </summary>
    Private Function minimoon(ByVal t As Double) As DualArray '   Returns Ras & decs for the Moon

        Dim arc As Double
        Dim B As Double
        Dim cosB As Double
        Dim coeflunlon As Double
        Dim coeflunpar As Double
        Dim coso As Double
        Dim D As Double
        Dim L As Double
        Dim MPrime As Double
        Dim M As Double
        Dim EclipticLon As Double
        Dim OMEGA As Double
        Dim sino As Double
        Dim t2 As Double
        Dim theta As Double
        Dim twoPI As Double
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim eqY As Double
        Dim eqZ As Double
        Dim rho As Double
        Dim Result As DualArray

        twoPI = 2 * m_dPI
        ' arc is arcseconds per radian; the periodic terms below are in arcseconds and are divided
        ' either by it or by 1296000, the arcseconds in a full circle.
        arc = 206264.8062
        coso = 0.91748
        sino = 0.39778
        ' L stays in revolutions and later takes the longitude correction as a fraction of a
        ' circle, while M, MPrime, D and OMEGA are turned into radians for the sine terms.
        L = Me.GetFraction(0.606433 + 1336.855225 * t)
        M = twoPI * Me.GetFraction(0.374897 + 1325.55241 * t)
        MPrime = twoPI * Me.GetFraction(0.993133 + 99.997361 * t)
        D = twoPI * Me.GetFraction(0.827361 + 1236.853086 * t)
        OMEGA = twoPI * Me.GetFraction(0.259086 + 1342.227825 * t)
        coeflunlon = 22640 * Math.Sin(M)
        coeflunlon = coeflunlon + -4586 * Math.Sin(M - 2 * D)
        coeflunlon = coeflunlon + 2370 * Math.Sin(2 * D)
        coeflunlon = coeflunlon + 769 * Math.Sin(2 * M)
        coeflunlon = coeflunlon + -668 * Math.Sin(MPrime)
        coeflunlon = coeflunlon + -412 * Math.Sin(2 * OMEGA)
        coeflunlon = coeflunlon + -212 * Math.Sin(2 * M - 2 * D)
        coeflunlon = coeflunlon + -206 * Math.Sin(M + MPrime - 2 * D)
        coeflunlon = coeflunlon + 192 * Math.Sin(M + 2 * D)
        coeflunlon = coeflunlon + -165 * Math.Sin(MPrime - 2 * D)
        coeflunlon = coeflunlon + -125 * Math.Sin(D)
        coeflunlon = coeflunlon + -110 * Math.Sin(M + MPrime)
        coeflunlon = coeflunlon + 148 * Math.Sin(M - MPrime)
        coeflunlon = coeflunlon + -55 * Math.Sin(2 * OMEGA - 2 * D)
        ' theta adds the longitude perturbation sum to OMEGA, cancelling its 2 * OMEGA term and
        ' adding a separate MPrime term, and drives the 18520-arcsecond latitude term below.
        theta = OMEGA + (coeflunlon + 412 * Math.Sin(2 * OMEGA) + 541 * Math.Sin(MPrime)) / arc
        t2 = OMEGA - 2 * D
        coeflunpar = -526 * Math.Sin(t2)
        coeflunpar = coeflunpar + 44 * Math.Sin(M + t2)
        coeflunpar = coeflunpar + -31 * Math.Sin(-M + t2)
        coeflunpar = coeflunpar + -23 * Math.Sin(MPrime + t2)
        coeflunpar = coeflunpar + 11 * Math.Sin(-MPrime + t2)
        coeflunpar = coeflunpar + -25 * Math.Sin(-2 * M + OMEGA)
        coeflunpar = coeflunpar + 21 * Math.Sin(-M + OMEGA)
        ' Ecliptic longitude
        EclipticLon = twoPI * Me.GetFraction(L + coeflunlon / 1296000)
        ' Ecliptic latitude
        B = (18520 * Math.Sin(theta) + coeflunpar) / arc
        ' Convert to equatorial coordinates
        cosB = Math.Cos(B)
        ' dX, dY, dZ is the unit vector of the position in ecliptic axes.
        dX = cosB * Math.Cos(EclipticLon)
        dY = cosB * Math.Sin(EclipticLon)
        dZ = Math.Sin(B)
        ' Rotation about the X axis into equatorial axes, by an angle whose cosine and sine are
        ' coso and sino.
        eqY = coso * dY - sino * dZ
        eqZ = sino * dY + coso * dZ
        ' Because the vector has unit length, rho is its distance from the polar axis, sqrt(dX^2 +
        ' eqY^2), which both the declination and the half-angle right ascension use.
        rho = Math.Sqrt(1 - eqZ * eqZ)
        ' Now the declination
        Result.dec = 360 / twoPI * Math.Atan(eqZ / rho)
        ' Now the right ascension
        Result.ra = 48 / twoPI * Math.Atan(eqY / (dX + rho))
        ' Right ascension comes from tan(a/2) = eqY / (dX + rho), so twice the arctangent covers
        ' the full circle without a quadrant test; 48 / twoPI turns that doubled angle into hours,
        ' and a negative result gets 24 added.
        If Result.ra < 0 Then Result.ra = Result.ra + 24
        Return Result

    End Function
    ' minimoon
    Private Function GetFraction(ByVal dValue As Double) As Double

        ' Fix truncates toward zero, so negative input keeps its sign: -1.25 gives -0.25, unlike
        ' Range, which returns a non-negative value.
        Return dValue - Fix(dValue)

    End Function

    ''' <summary>
    ''' Fits the parabola y = A2*x^2 + b*x + c through samples at x = -1, 0 and 1, returning its
    ''' vertex (xe, ye), its real roots, and in nz how many roots lie within [-1, 1].
    ''' </summary>
    Private Function Quad(ByVal ym As Double, ByVal yz As Double, ByVal yp As Double) As QuadArray

        Dim b As Double
        Dim c As Double
        Dim d As Double
        Dim x1 As Double
        Dim x2 As Double
        Dim A2 As Double

        Dim Result As QuadArray     'Needed to return data to calling function
        Result.nz = 0

        A2 = 0.5 * (ym + yp) - yz
        b = 0.5 * (yp - ym)
        c = yz
        ' Double division does not throw, so three collinear samples (A2 = 0) yield an infinite or
        ' NaN vertex.
        Result.xe = -b / (2 * A2)
        Result.ye = (A2 * Result.xe + b) * Result.xe + c

        d = b * b - 4 * A2 * c
        ' d becomes half the square root of the discriminant, so xe -/+ d / |A2| are the roots
        ' with x1 <= x2; without a positive discriminant nz, z1 and z2 stay 0.
        If d > 0 Then d = 0.5 * Math.Sqrt(d)
        If d > 0 Then
            x1 = (Result.xe - d / Math.Abs(A2))
            x2 = (Result.xe + d / Math.Abs(A2))
            If Math.Abs(x1) <= 1 Then Result.nz = Result.nz + 1
            If Math.Abs(x2) <= 1 Then Result.nz = Result.nz + 1
            ' When only x2 is in range it is copied into z1, so a single crossing is always read
            ' from z1; samples -1, 1, 1 give A2 = -1, b = 1, vertex (0.5, 1.25), roots -0.618 and
            ' 1.618, nz = 1 and z1 = -0.618.
            If x1 < -1 Then x1 = x2
            Result.z1 = x1
            Result.z2 = x2
        End If
        Quad = Result
    End Function ' Quad

    ''' <summary>
    ''' dJDate is the modified Julian date at 0h and dHour is hours after it. The return value is
    ''' the sine of the altitude.
    ''' </summary>
    Private Function SinAlt(ByVal iObject As ObjectType, ByVal dJDate As Double, ByVal dHour As Double, ByVal dLat As Double, ByVal dLon As Double) As Double

        Dim sinAltitude As Double
        Dim cosDec As Double
        Dim sinlat As Double
        Dim coslat As Double
        Dim RA As Double
        Dim T As Double
        Dim ut As Double
        Dim Dec As Double
        Dim h As Double
        Dim ar As DualArray

        ' returns the sine of the altitude of the object

        sinlat = Math.Sin(Me.DegToRad(dLat))   ' convert to radians
        coslat = Math.Cos(Me.DegToRad(dLat))
        ' ut is the sample instant as a modified Julian date; T is centuries from J2000.0 for the
        ' position routines.
        ut = dJDate + dHour / 24
        T = (ut - 51544.5) / 36525
        If iObject = ObjectType.Sun Then ar = Me.minisun(T)
        If iObject = ObjectType.Moon Then ar = Me.minimoon(T)
        Dec = ar.dec
        RA = ar.ra
        ' Hour angle in degrees at 15 degrees per sidereal hour; the next line is the altitude
        ' formula sin(lat)sin(dec) + cos(lat)cos(dec)cos(h).
        h = 15 * (Me.lmst(ut, dLon) - RA)
        sinAltitude = sinlat * Math.Sin(Me.DegToRad(Dec)) + coslat * Math.Cos(Me.DegToRad(Dec)) * Math.Cos(Me.DegToRad(h))
        Return sinAltitude    ' SinAlt

    End Function

    Private Function DegToRad(ByVal dValue As Double) As Double

        Return m_dPI * dValue / 180

    End Function

    Private Function RadToDeg(ByVal dValue As Double) As Double

        Return 180 * dValue / m_dPI

    End Function

    ''' <summary>
    ''' Returns solar noon in minutes after UTC midnight for a west-positive longitude in degrees,
    ''' the sign GetSolarNoon produces by negating its input.
    ''' </summary>
    Private Function CalcSolNoonUTC(ByVal dJulianCent As Double, ByVal longitude As Double) As Double

        Dim tnoon As Double
        Dim equationOfTime As Double
        Dim newt As Double
        '*** First pass uses approximate solar noon to calculate eqtime
        tnoon = Me.CalcTimeJulianCent(Me.CalcJDFromJulianCent(dJulianCent) + 0.5 + longitude / 360.0)
        ' The equation of time is taken at approximate noon: the date's Julian day plus half a day
        ' plus the longitude's fraction of a day.
        equationOfTime = Me.CalcEquationOfTime(tnoon)
        ' Each degree of longitude is 4 minutes: at 75 degrees west with an equation of time of 5
        ' minutes, noon is 720 + 300 - 5 = 1015 minutes, 16:55 UTC.
        newt = 720 + (longitude * 4) - equationOfTime ' min
        Return newt
    End Function ' CalcSolNoonUTC

    ''' <summary>
    ''' Returns the equation of time in minutes from the obliquity, the sun's mean longitude and
    ''' anomaly, and the orbit's eccentricity, all taken at the same instant in Julian centuries.
    ''' </summary>
    Private Function CalcEquationOfTime(ByVal dJulianCenturies As Double) As Double

        Dim epsilon As Double
        Dim L0 As Double
        Dim e As Double
        Dim M As Double
        Dim y As Double
        Dim sin2L0 As Double
        Dim sinM As Double
        Dim cos2L0 As Double
        Dim sin4L0 As Double
        Dim sin2M As Double
        Dim Etime As Double

        '*** in degrees
        epsilon = Me.CalcObliquityCorrection(dJulianCenturies)
        L0 = Me.CalcGeomMeanLongSun(dJulianCenturies)
        e = Me.CalcEccentricityEarthOrbit(dJulianCenturies)
        M = Me.CalcGeomMeanAnomalySun(dJulianCenturies)
        ' y is the square of the tangent of half the obliquity, the factor the series below is
        ' built on.
        y = Math.Tan(Me.DegToRad(epsilon) / 2) ^ 2
        sin2L0 = Math.Sin(2 * Me.DegToRad(L0))
        sinM = Math.Sin(Me.DegToRad(M))
        cos2L0 = Math.Cos(2 * Me.DegToRad(L0))
        sin4L0 = Math.Sin(4 * Me.DegToRad(L0))
        sin2M = Math.Sin(2 * Me.DegToRad(M))
        '*** equation of time in rad
        Etime = y * sin2L0 - 2.0 * e * sinM + 4.0 * e * y * sinM * cos2L0 - 0.5 * y * y * sin4L0 - 1.25 * e * e * sin2M
        ' Radians to degrees, then 4 minutes per degree: 0.01 rad is about 0.573 degrees, or 2.29
        ' minutes.
        Return Me.RadToDeg(Etime) * 4 '*** min

    End Function ' CalcEquationOfTime

    Private Function CalcGeomMeanAnomalySun(ByVal dJulianCenturies As Double) As Double

        ' Degrees, not wrapped; it is only used through sines, so extra turns do not change
        ' results.
        Return 357.52911 + dJulianCenturies * (35999.05029 - 0.0001537 * dJulianCenturies)

    End Function ' CalcGeomMeanAnomalySun

    Private Function CalcEccentricityEarthOrbit(ByVal dJulianCent As Double) As Double

        Return 0.016708634 - dJulianCent * (0.000042037 + 0.0000001267 * dJulianCent)

    End Function ' CalcEccentricityEarthOrbit

    Private Function CalcGeomMeanLongSun(ByVal dJulianCent As Double) As Double

        Dim dVal As Double
        dVal = 280.46646 + dJulianCent * (36000.76983 + 0.0003032 * dJulianCent)
        ' Adds or subtracts 360 one turn per pass until the value lies in [0, 360), so a larger
        ' century count takes more passes.
        Do Until dVal < 360 And dVal >= 0
            If dVal > 360 Then
                dVal = dVal - 360
            ElseIf dVal < 0 Then
                dVal = dVal + 360
            End If
        Loop
        Return dVal
    End Function ' CalcGeomMeanLongSun

    Private Function CalcObliquityCorrection(ByVal dJulianCent As Double) As Double
        Dim dObliquity As Double
        Dim dOmegaVal As Double

        dObliquity = Me.CalcMeanObliquityOfEcliptic(dJulianCent)
        dOmegaVal = 125.04 - 1934.136 * dJulianCent

        ' Corrects the mean obliquity by a small term in the cosine of an angle that moves
        ' linearly with time.
        Return dObliquity + 0.00256 * Math.Cos(Me.DegToRad(dOmegaVal))

    End Function ' CalcObliquityCorrection

    Private Function CalcMeanObliquityOfEcliptic(ByVal dJulianCent As Double) As Double

        Dim dSecs As Double
        dSecs = 21.448 - dJulianCent * (46.815 + dJulianCent * (0.00059 - dJulianCent * 0.001813))
        ' 23 degrees 26 minutes plus dSecs seconds; at T = 0 that is 23 + (26 + 21.448 / 60) / 60,
        ' about 23.4393 degrees.
        Return 23.0 + (26.0 + (dSecs / 60.0)) / 60.0

    End Function ' CalcMeanObliquityOfEcliptic

    Private Function CalcJDFromJulianCent(ByVal dJulianCent As Double) As Double

        ' Inverse of CalcTimeJulianCent: 36525 days per Julian century, counted from JD 2451545.0.
        Return dJulianCent * 36525.0 + 2451545.0

    End Function ' CalcJDFromJulianCent

    Private Function CalcTimeJulianCent(ByVal dJulianDate As Double) As Double

        Return (dJulianDate - 2451545.0) / 36525.0

    End Function ' CalcTimeJulianCent

    Private Function CalcJulianDate(ByVal dtDate As DateTime) As Double

        ' Returns the modified Julian date at midnight of the given date

        Dim dYear As Double
        Dim dMonth As Double
        Dim dDay As Double
        Dim dDateNum As Double
        Dim dB As Double

        dYear = dtDate.Year
        dMonth = dtDate.Month
        dDay = dtDate.Day
        ' January and February count as months 13 and 14 of the previous year, so the leap day
        ' falls at the end of the counting year and the 30.6001 month term holds.
        If dMonth <= 2 Then
            dMonth = dMonth + 12
            dYear = dYear - 1
        End If
        dDateNum = 10000 * dYear + 100 * dMonth + dDay
        ' Dates up to this threshold, in the same year*10000 + month*100 + day form, use the
        ' Julian-calendar leap rule; later ones use the Gregorian rule.
        If dDateNum <= 15821004.1 Then
            '*** Julian calendar
            dB = -2 + Fix((dYear + 4716) / 4) - 1179
        Else
            '*** Gregorian calendar
            dB = Fix(dYear / 400) - Fix(dYear / 100) + Fix(dYear / 4)
        End If
        dDateNum = 365 * dYear - 679004
        ' With shifted year 1999, month 13, day 1: dB = 4 - 19 + 499 = 484, 365 * 1999 - 679004 =
        ' 50631, Fix(30.6001 * 14) = 428, giving 50631 + 484 + 428 + 1 = 51544.
        Return dDateNum + dB + Fix(30.6001 * (dMonth + 1)) + dDay

    End Function ' CalcJulianDate

    ''' <summary>
    ''' Low-precision solar position for t in Julian centuries from J2000.0, returning declination
    ''' in degrees and right ascension in hours within [0, 24).
    ''' </summary>
    Private Function minisun(ByVal t As Double) As DualArray

        Dim coso As Double
        Dim sino As Double
        Dim cose As Double
        Dim sine As Double
        Dim L As Double
        Dim M As Double
        Dim EclipticLon As Double
        Dim sinB As Double
        Dim cosB As Double
        Dim sinRA As Double
        Dim twoPI As Double
        Dim Result As DualArray

        twoPI = 2 * m_dPI
        coso = 0.91748
        sino = 0.39778
        M = twoPI * Me.GetFraction(0.993133 + 99.997361 * t)
        ' L is the correction to the mean anomaly in arcseconds; it is added, with a linear term,
        ' to the ecliptic longitude as a fraction of 1296000.
        L = 6893 * Math.Sin(M) + 72 * Math.Sin(2 * M)
        '  ecliptic longitude
        EclipticLon = twoPI * Me.GetFraction(0.7859453 + M / twoPI + (6191.2 * t + L) / 1296000)
        sine = Math.Sin(EclipticLon)
        cose = Math.Cos(EclipticLon)
        sinRA = coso * sine
        ' The solar latitude is taken as zero, so the equatorial Z component is just sino times
        ' the sine of the longitude, and cosB plays the role of rho in minimoon.
        sinB = sino * sine
        cosB = Math.Sqrt(1 - sinB * sinB)
        '*** Sun's declination
        Result.dec = 360 / twoPI * Math.Atan(sinB / cosB)
        '*** sun's right ascension
        Result.ra = 48 / twoPI * Math.Atan(sinRA / (cose + cosB))
        ' Uses the same half-angle right ascension as minimoon, with cose as the X component.
        If Result.ra < 0 Then Result.ra = Result.ra + 24
        Return Result

    End Function ' minisun

#End Region

#Region "Public Functions and Subroutines..."

    ''' <summary>
    ''' Searches three consecutive days (the day before dtDate, dtDate and the day after) for rise
    ''' and set hours of the sun, the moon or a twilight threshold. Hours count from that day's
    ''' local midnight, or UTC midnight when ReturnUTC is set. In the results, -1 means only the
    ''' other event occurred, -2 means the object stayed above the threshold and -3 means it stayed
    ''' below.
    ''' </summary>
    Public Function GetRiseSet(ByVal iReturnType As ReturnType, ByVal dLat As Double, ByVal dLon As Double, ByVal dtDate As Date) As RiseSetTimes

        ' Calculates the rise and setting times for the sun or moon

        Dim i As Double
        Dim after As Double
        Dim before As Double
        Dim centre As Double
        Dim above As Boolean 'Was the object above the horizon at the start
        Dim foundRise As Boolean  'Was there any rise
        Dim foundSet As Boolean      'Was there any set
        Dim z1 As Double        'z1 and z2 are the hours of rise and set
        Dim z2 As Double
        Dim ut As Double
        Dim sinThreshold As Double
        Dim d As Double
        Dim np As Double
        Dim Result As RiseSetTimes
        Dim iObject As ObjectType

        foundRise = False
        foundSet = False
        above = False
        ' Starts one day early, at local midnight expressed in universal time: for TimeZone -5
        ' without DST, 5/24 of a day is added before the day is subtracted.
        ut = Me.CalcJulianDate(dtDate) - IIf(Not m_bReturnUTC, (m_dTimeZone + IIf(m_bDST, 1, 0)) / 24, 0) - 1

        ' Choose is 1-based, so ReturnType values 1 to 5 pick -50 arcminutes, -6, -12 and -18
        ' degrees, and +8 arcminutes; an out-of-range type gives Nothing, which converts to a
        ' threshold of 0.
        sinThreshold = Math.Sin(Me.DegToRad(Choose(iReturnType, -50.0 / 60.0, -6, -12, -18, 8.0 / 60.0)))
        ' Only MoonRiseSet uses the moon; every twilight type is a sun threshold.
        iObject = IIf(iReturnType = ReturnType.MoonRiseSet, ObjectType.Moon, ObjectType.Sun)
        For np = 0 To 2
            ' Windows are centred on hours 1, 3, ..., 23, each spanning i - 1 to i + 1, so twelve
            ' windows cover the day and each after sample is reused as the next before.
            i = 1 'first try initial height above any rising
            foundRise = False
            foundSet = False
            before = SinAlt(iObject, ut, i - 1, dLat, dLon) - sinThreshold
            ' above records only the state at the day's first sample and decides between -2 and -3
            ' when nothing is found.
            above = before > 0
            Do


                centre = SinAlt(iObject, ut, i, dLat, dLon) - sinThreshold
                after = SinAlt(iObject, ut, i + 1, dLat, dLon) - sinThreshold

                ' Quad's roots are offsets in hours from the window centre i.
                d = Quad(before, centre, after).nz
                If d = 0 Then
                ElseIf d = 1 Then 'Exact root found
                    ' With one crossing, a negative start value means the altitude rose through
                    ' the threshold.
                    If before < 0 Then 'must be a rise
                        z1 = i + Quad(before, centre, after).z1
                        foundRise = True

                    Else 'must be a set
                        z2 = i + Quad(before, centre, after).z1
                        foundSet = True
                    End If

                ElseIf d = 2 Then

                    ' With two crossings, a vertex below the threshold means the altitude dipped
                    ' under and came back, so the earlier root is the set and the later one the
                    ' rise; otherwise the rise comes first.
                    If Quad(before, centre, after).ye < 0 Then 'eastern event then  top, set
                        z1 = i + Quad(before, centre, after).z2
                        z2 = i + Quad(before, centre, after).z1

                    Else 'western event then bottom,  rise
                        z1 = i + Quad(before, centre, after).z1
                        z2 = i + Quad(before, centre, after).z2
                    End If
                    foundRise = True
                    foundSet = True
                End If


                before = after
                i += 2 ' jump to next interval
            Loop Until (i > 24) Or (foundRise And foundSet)


            ' A later window can overwrite an earlier z1 or z2 before the loop stops, and values
            ' left over from a previous day are replaced here whenever the matching flag is false.
            If foundRise Or foundSet Then 'Was calculated so defined
                If Not foundRise Then z1 = -1
                If Not foundSet Then z2 = -1
            Else 'This day did not have any rise or set
                If above Then
                    z1 = -2 ' above horizon
                    z2 = -2
                Else
                    z1 = -3 ' always below horizon
                    z2 = -3
                End If
            End If

            ' np 0, 1 and 2 stand for the previous day, dtDate and the next day.
            Select Case np
                Case 0
                    Result.dPrevRise = z1
                    Result.dPrevSet = z2
                Case 1
                    Result.dDateRise = z1
                    Result.dDateSet = z2
                Case 2
                    Result.dNextRise = z1
                    Result.dNextSet = z2

            End Select

            ut = ut + 1 ' next day

        Next np

        Return Result


    End Function

    ''' <summary>
    ''' Returns solar noon in hours for an east-positive longitude, as local time unless ReturnUTC
    ''' is set.
    ''' </summary>
    Public Function GetSolarNoon(ByVal dLon As Double, ByVal dtDate As DateTime) As Double

        'calculates solar noon

        dLon = dLon * -1

        Dim dCentury As Double
        Dim julianDate As Double
        Dim julianCenturies As Double
        Dim newTime As Double
        Dim dYear As Double
        Dim dDay As Double
        Dim dMonth As Double
        dYear = dtDate.Year
        dMonth = dtDate.Month
        dDay = dtDate.Day
        If dMonth <= 2 Then
            dYear = dYear - 1
            dMonth = dMonth + 12
        End If
        ' Julian day at 0h, always with the Gregorian century correction: for shifted year 1999,
        ' month 13, day 1 the correction is 2 - 19 + 4 = -13, and the sum is 2452653 + 428 + 1 -
        ' 13 - 1524.5 = 2451544.5.
        dCentury = Fix(dYear / 100)
        '*** Gregorian calendar correction
        newTime = 2 - dCentury + Fix(dCentury / 4)
        '*** calc julian date
        julianDate = Fix(365.25 * (dYear + 4716)) + Fix(30.6001 * (dMonth + 1)) + dDay + newTime - 1524.5
        '*** calc celestial time
        julianCenturies = Me.CalcTimeJulianCent(julianDate)
        '*** calculate solar noon
        newTime = Me.CalcSolNoonUTC(julianCenturies, dLon)
        '*** convert to local time
        If Not m_bReturnUTC Then newTime = newTime + (60 * m_dTimeZone + IIf(m_bDST, 60, 0))
        '*** covert to hours
        newTime = newTime / 60


        ' Only one day is removed from values of 24 or more; a result below zero is returned
        ' unchanged.
        If newTime >= 24 Then newTime = newTime - 24

        Return newTime

    End Function

    ''' <summary>
    ''' Finds the new and full moons whose dates fall in dtDate's month and year, writes them in
    ''' order into audtReturn from index 0, and returns how many were written; the array must
    ''' already have room for each one.
    ''' </summary>
    Public Function GetNewFullMoon(ByVal dtDate As DateTime, ByRef audtReturn() As Phase) As Integer

        ' Calculates dates of new and full moon
        Dim iCount As Integer
        Dim k As Double
        Dim T As Double
        Dim T2 As Double
        Dim T3 As Double
        Dim JD As Double
        Dim MPrime As Double
        Dim F As Double
        Dim MeanFraction As Double
        Dim Fraction As Double
        Dim BLat As Double
        Dim SunAnomaly As Double
        Dim dtEvent As Date
        Dim Found As Boolean
        Dim D As Double
        Dim Sun As Double
        Dim Moon As Double
        Dim MeanDays As Double
        Dim dStep As Double

        '-- Calculate the number of moons that have elapsed since 1900 (which is month 0),
        '-- remembering that there are 12.3685 moon months per year
        k = Int((dtDate.Year - 1900) * 12.3685)
        '-- Calculate time in Julian Centuries since 1900 January, 0.5
        T = (dtDate.Year - 1899.5) / 100
        ' k counts lunations only up to about the start of dtDate's year, so the up to 28
        ' half-lunation steps below (about 14 months) reach any month of that year.
        T2 = T * T
        T3 = T * T * T
        '-- The mean date of the New moon, whole days and fraction kept apart
        MeanDays = 2415020 + 29 * k
        ' Whole days (MeanDays) and the fraction are kept apart; together 29 * k and 0.53058868 *
        ' k give 29.53058868 days per lunation.
        MeanFraction = (0.0001178 * T2) - (0.000000155 * T3)
        MeanFraction = MeanFraction + 0.75933 + 0.53058868 * k
        MeanFraction = MeanFraction - (0.000837 * T) - (0.000335 * T2)

        '-- Compute the mean Sun anomaly and correct it
        SunAnomaly = k * 0.08084821133
        ' Each anomaly keeps only the fractional revolution of k times its per-lunation rate,
        ' converted to degrees, plus its epoch value.
        SunAnomaly = 360 * (SunAnomaly - Int(SunAnomaly)) + 359.2242
        SunAnomaly = SunAnomaly - (0.0000333 * T2)
        SunAnomaly = SunAnomaly - (0.00000347 * T3)

        '-- Compute the mean Moon anomaly
        MPrime = k * 0.07171366128
        MPrime = 360 * (MPrime - Int(MPrime)) + 306.0253
        MPrime = MPrime + (0.0107306 * T2)
        MPrime = MPrime + (0.00001236 * T3)

        '-- Compute the Moon argument of latitude
        BLat = k * 0.08519585128
        BLat = 360 * (BLat - Int(BLat)) + 21.2964
        BLat = BLat - (0.0016528 * T2)
        BLat = BLat - (0.00000239 * T3)

        JD = 0 : F = 0 : Fraction = 0 : D = 0 : Sun = 0 : Moon = 0
        Found = False : iCount = 0

        '-- Each step moves half a lunar month forward, alternating
        '-- between new moon (even steps) and full moon (odd steps)
        For dStep = 0 To 28
            ' Each step adds 14 whole days and 0.765294 to the fraction, 14.765294 days in all,
            ' which is half the lunation length above; D = dStep / 2 advances the angles by half
            ' their per-lunation rates.
            JD = MeanDays + (14 * dStep)
            Fraction = MeanFraction + (0.765294 * dStep)
            D = dStep / 2
            Sun = Me.DegToRad(SunAnomaly + (D * 29.10535608))
            Moon = Me.DegToRad(MPrime + (D * 385.81691806))
            F = Me.DegToRad(BLat + (D * 390.67050646))

            '-- Apply the correction terms
            Fraction = Fraction - (0.4068 * Math.Sin(Moon))
            Fraction = Fraction + ((0.1734 - (0.000393 * T)) * Math.Sin(Sun))
            Fraction = Fraction + (0.0161 * Math.Sin(2 * Moon))
            Fraction = Fraction + (0.0104 * Math.Sin((2 * F)))
            Fraction = Fraction - (0.0074 * Math.Sin((Sun - Moon)))
            Fraction = Fraction - (0.0051 * Math.Sin((Sun + Moon)))
            Fraction = Fraction + (0.0021 * Math.Sin((2 * Sun)))
            Fraction = Fraction + (0.001 * Math.Sin(((2 * F) - Moon)))
            ' Fraction can exceed one day; Math.Round, which rounds halves to even, folds it into
            ' the whole day number, so dtEvent carries no time of day.
            JD = JD + Math.Round(Fraction)
            ' JD 2451545 corresponds to the date literal used here, so the difference is a plain
            ' day offset.
            dtEvent = DateAdd(DateInterval.Day, JD - 2451545, #1/1/2000#)
            If dtEvent.Month = dtDate.Month Then
                If dtEvent.Year = dtDate.Year Then
                    ' Even steps are new moons and odd steps full moons.
                    audtReturn(iCount).iPhase = IIf(dStep Mod 2 = 0, NewFull.iNew, NewFull.iFull)
                    audtReturn(iCount).dtDate = dtEvent
                    iCount = iCount + 1
                    Found = True
                End If
            Else
                ' Stops at the first event after the matched run; events before the month are
                ' skipped without stopping.
                If Found Then Exit For
            End If
        Next

        Return iCount

    End Function

    ''' <summary>
    ''' Returns the moon's position in its cycle as whole degrees from 0 to 360 for day iDay,
    ''' counted from the day count stored by SetMoonPhaseMonthYear.
    ''' </summary>
    Public Function GetMoonPhase(ByVal iDay As Integer) As Integer

        Dim dNewMoonDays As Double
        Dim dCycleFraction As Double
        Dim iDegrees As Integer

        dNewMoonDays = m_dMoonPhaseRefDays + iDay
        ' Dividing by the mean lunation length turns days into cycles; the fractional part is the
        ' position within the current cycle.
        dNewMoonDays = dNewMoonDays / 29.530588853
        dCycleFraction = dNewMoonDays - Fix(dNewMoonDays)

        ' Rounding gives 360 for fractions above 359.5/360, which is the same phase as 0.
        iDegrees = CInt(Math.Round(dCycleFraction * 360, 0))

        ' Fix truncates, so days before the reference leave a negative fraction: -0.25 gives -90,
        ' which is shifted to 270.
        If iDegrees < 0 Then iDegrees = iDegrees + 360
        Return iDegrees
    End Function

    ''' <summary>
    ''' Only the Year and Month of the assigned value are used; the setter turns them into a day
    ''' count, offset by a constant, to which GetMoonPhase adds iDay.
    ''' </summary>
    Property SetMoonPhaseMonthYear() As DateTime
        Get
            Return m_dtPhaseDate
        End Get
        Set(ByVal Value As DateTime)
            m_dtPhaseDate = Value

            Dim dYear As Double
            Dim dMonth As Double
            Dim dYearDays As Double

            ' January and February move to the previous year (Int((12 - 1) / 10) = 1, Int((12 - 3)
            ' / 10) = 0), and the next lines renumber months from March = 0 to February = 11.
            dYear = Value.Year - Int((12 - Value.Month) / 10)
            dMonth = Value.Month + 9
            If (dMonth >= 12) Then dMonth = dMonth - 12
            dYearDays = Int(365.25 * (dYear + 4712))
            Dim dMonthDays As Double
            ' Days into the March-based year: 0 for March, Int(306.5) = 306 for January.
            dMonthDays = Int(30.6 * dMonth + 0.5)
            Dim dCenturyDays As Double
            ' Gregorian century correction, subtracted from the Julian-style count of year days.
            dCenturyDays = Int(Int(dYear / 100 + 49) * 3 / 4) - 38
            m_dMoonPhaseRefDays = dYearDays + dMonthDays - dCenturyDays + 59 - 2451550.1

        End Set
    End Property

#End Region

#Region "Options and Properties..."

    ''' <summary>
    ''' Values must stay 1 to 5 in this order, because GetRiseSet passes them to Choose to pick the
    ''' threshold altitude.
    ''' </summary>
    Public Enum ReturnType As Integer
        SunRiseSet = 1
        CivilTwilight = 2
        NauticalTwilight = 3
        AstroTwilight = 4
        MoonRiseSet = 5
    End Enum

    ''' <summary>
    ''' GetNewFullMoon stores iNew or iFull in Phase.iPhase.
    ''' </summary>
    Public Enum NewFull
        iNone
        iNew
        iFull
    End Enum

    Private Enum ObjectType As Integer
        Sun = 1
        Moon = 2
    End Enum

    Public Structure SunRiseSet
        Dim dRise As Double
        Dim dSet As Double
    End Structure
    Public Structure RiseSetTimes
        Dim dPrevRise As Double
        Dim dPrevSet As Double
        Dim dDateRise As Double
        Dim dDateSet As Double
        Dim dNextRise As Double
        Dim dNextSet As Double
    End Structure

    ''' <summary>
    ''' Result of Quad: nz is the number of roots in [-1, 1], z1 and z2 are roots as offsets from
    ''' the centre sample, and xe, ye is the vertex.
    ''' </summary>
    Public Structure QuadArray
        Dim nz As Double
        Dim z1 As Double
        Dim z2 As Double
        Dim xe As Double
        Dim ye As Double
    End Structure

    ''' <summary>
    ''' Declination in degrees and right ascension in hours.
    ''' </summary>
    Public Structure DualArray
        Dim dec As Double
        Dim ra As Double
    End Structure

    Public Structure AgeAngle
        Dim iAge As Integer
        Dim iAngle As Integer
    End Structure

    Public Structure Phase
        Dim iPhase As Integer
        Dim dtDate As Date
    End Structure

    ''' <summary>
    ''' When True, GetRiseSet and GetSolarNoon ignore TimeZone and DST and report UTC hours.
    ''' </summary>
    Property ReturnUTC() As Boolean
        Get
            Return m_bReturnUTC
        End Get
        Set(ByVal Value As Boolean)
            m_bReturnUTC = Value
        End Set
    End Property

    ''' <summary>
    ''' Hours east of UTC, as added to UTC results; being a Double, it allows fractional zones.
    ''' </summary>
    Property TimeZone() As Double
        Get
            Return m_dTimeZone
        End Get
        Set(ByVal Value As Double)
            m_dTimeZone = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds one hour on top of TimeZone wherever TimeZone is applied.
    ''' </summary>
    Property DST() As Boolean
        Get
            Return m_bDST
        End Get
        Set(ByVal Value As Boolean)
            m_bDST = Value
        End Set
    End Property

#End Region

End Class
