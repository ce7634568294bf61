Option Explicit On
Option Strict Off

Imports System.Runtime.InteropServices
Imports System.Text
Imports OpenNETCF.Win32

''' <summary>
''' Checks product keys and derives serial numbers from them.
''' </summary>
Public Class clsPKCheck

    'Version #1.0.0, for App-specific
    'ProductKey validity check (without a CLSID key) and Serial Number generation.
    'String length: 24
    'cProductKey field has String format "NNNNN-NNNN-NNNN-NNNNNNNN" and is not case-sensitive.
    'iProductCode can be any independent int16 number assigned to minimize reverse-engineering.
    Public Function CheckProductKey(ByVal cProductKey As String, ByVal iProductCode As Integer) As Boolean
        Dim iAsc As Integer, iTemp As Integer, iProduct As Integer, iCount As Integer, iLoop As Integer
        Dim blnReturn As Boolean = False

        cProductKey = cProductKey.Replace("-", "")
        cProductKey = cProductKey.Replace(" ", "")
        cProductKey = cProductKey.ToUpper()

        ' Only 20 characters add to iCount (the first five of each group), each 50 to 90. So
        ' iProductCode must lie between 1000 and 1800 to ever match.
        If (cProductKey.Length = 24) And (iProductCode <> 0) Then
            iCount = 0
            For iLoop = 0 To 18 Step 6
                For iTemp = 0 To 5
                    iAsc = Asc(cProductKey.Chars(iLoop + iTemp))

                    Select Case iAsc
                        Case 50 To 57            'ASCII for "2"-"9"
                        Case 65 To 90            'ASCII for "A"-"Z"
                        Case Else
                            Exit For
                    End Select

                    ' The sixth character of each group is a check character and is not counted.
                    If iTemp < 5 Then
                        iCount += iAsc
                    End If
                    Select Case iTemp
                        Case 0                    'First digit of pair
                            iProduct = iAsc
                        Case 1
                            iProduct -= iAsc
                        Case 2
                            iProduct *= iAsc
                        Case 3
                            iProduct += iAsc
                        Case 4
                            iProduct \= iAsc     'Integer DIVISION!!
                        Case 5
                            iProduct = Math.Abs(iProduct)               'Make iProduct always POSITIVE
                            ' This leaves 0 to 33. The next step maps 0-7 to "2"-"9" and 8-33 to
                            ' "A"-"Z". For example, "22222" gives ((50-50)*50+50)\50 = 1, so the
                            ' check character is "3".
                            Do While iProduct > 33            'Possibles = 8 numbers + 26 letters (where "C" and "S" are the same)
                                iProduct -= 33
                            Loop
                            Select Case iProduct
                                Case 0 To 7        '8 possibles
                                    iProduct += 50
                                Case 8 To 33       '26 possibles
                                    iProduct += 57
                            End Select
                            If iProduct <> iAsc Then Exit For
                    End Select
                Next
            Next

            If (iCount = iProductCode) And (iProduct = iAsc) Then
                blnReturn = True
            End If
        End If

        Return blnReturn

    End Function


    'Version #1.0.0, for App-specific
    'Returns Serial Number based on the Product Code and Product Key.
    Public Function GetSerialNumber(ByVal iProductCode As Integer, ByVal cProductKey As String) As String
        Dim cReturn As String = "(Unknown)", iLoop As Integer, iCount As Double, cTemp As String, iTemp As Integer

        cProductKey = cProductKey.Replace("-", "")
        cProductKey = cProductKey.Replace(" ", "")
        cProductKey = cProductKey.ToUpper()

        If iProductCode > 0 And cProductKey.Length = 24 Then                    'Next-best, just to prevent program-crash in future versions
            iCount = 0
            For iLoop = 0 To 12
                cTemp = ""
                For iTemp = 0 To 11
                    cTemp = cTemp & Asc(cProductKey.Substring(iLoop + iTemp, 1)).ToString
                Next
                ' A negative argument reseeds Rnd, so the same half-key always gives the same
                ' value.
                iCount += Rnd(-CSng(cTemp))
                ' Together with the step of 1, this visits only positions 0 and 12, so the key is
                ' read as two 12-character halves.
                iLoop += 11
            Next
            ' Each Rnd value is below 1, so the sum is below 2 and always has one digit before the
            ' point. That makes 16 digits once the point is removed, formatted as
            ' "1522-XXXXX-XXX-XXXXXXXX".
            cReturn = Format(iCount, "0.000000000000000")
            cReturn = cReturn.Replace(".", "")
            cReturn = cReturn.Insert(8, "-")
            cReturn = iProductCode.ToString & "-" & cReturn.Insert(5, "-")
        End If

        Return cReturn

    End Function

End Class
