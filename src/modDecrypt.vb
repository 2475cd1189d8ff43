''' <summary>
''' Validates a licence key purely by arithmetic on its characters. The key must split on hyphens
''' into exactly five groups, and the character codes of the first four characters of each group are
''' added together. The key passes when that total is divisible by any of five fixed divisors. The
''' Licenced and Trial flags are module-wide state that this code only initialises to False.
''' </summary>
Module modDecrypt
    Public Licenced As Boolean = False
    Public Trial As Boolean = False

    Public Function CheckLicence(strKey As String) As Boolean
        Try
            Dim Num1 As String
            Dim Num2 As String
            Dim Num3 As String
            Dim Num4 As String
            Dim Num5 As String

            Dim Total As Integer
            Dim ArrKeys(0 To 0) As String

            ' Split replaces the one-element array declared above. A key with no hyphen, including
            ' an empty key, yields a single part and is rejected.
            ArrKeys = Split(strKey, "-")

            If ArrKeys.Length <> 5 Then
                'Length of key contains complementary symbols must be 24	
                Return False
            Else

                ' Characters after the fourth in a group are ignored. If a group is shorter than
                ' four characters, Mid returns an empty string, AscW throws, and the catch returns
                ' False.
                Num1 = ArrKeys(0)
                Num2 = ArrKeys(1)
                Num3 = ArrKeys(2)
                Num4 = ArrKeys(3)
                Num5 = ArrKeys(4)

                'Check if key is valid i.e. sum of ascii values divisible by specifc = PRIME
                Total = AscW(Mid(Num1, 1, 1)) + AscW(Mid(Num1, 2, 1)) + AscW(Mid(Num1, 3, 1)) + AscW(Mid(Num1, 4, 1)) + _
                    AscW(Mid(Num2, 1, 1)) + AscW(Mid(Num2, 2, 1)) + AscW(Mid(Num2, 3, 1)) + AscW(Mid(Num2, 4, 1)) + _
                    AscW(Mid(Num3, 1, 1)) + AscW(Mid(Num3, 2, 1)) + AscW(Mid(Num3, 3, 1)) + AscW(Mid(Num3, 4, 1)) + _
                     AscW(Mid(Num4, 1, 1)) + AscW(Mid(Num4, 2, 1)) + AscW(Mid(Num4, 3, 1)) + AscW(Mid(Num4, 4, 1)) + _
                     AscW(Mid(Num5, 1, 1)) + AscW(Mid(Num5, 2, 1)) + AscW(Mid(Num5, 3, 1)) + AscW(Mid(Num5, 4, 1))

                'check divisibility
                If (Total Mod 37) = 0 Or (Total Mod 17) = 0 Or (Total Mod 47) = 0 Or _
                (Total Mod 53) = 0 Or (Total Mod 62) = 0 Then
                    ' For example, a total of 1258 equals 37 × 34 and passes, while 1259 leaves a
                    ' remainder for every divisor and fails.
                    Return True
                Else
                    Return False
                End If

            End If

        Catch ex As Exception
            ' Any exception, such as one caused by a short group, is shown with its stack trace
            ' and the key is treated as invalid.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try
    End Function

End Module
