'************************************************************************************************
' Stand-in for the company's common calculations cls共通処理 (not available here): consumption tax
' in and out, the JAN check digit and rounding. Rounding type 0 truncates, 1 rounds half up,
' 2 rounds up; mintInKeta is the number of decimals kept.
'************************************************************************************************
Namespace cls共通処理
    Public Class mcls共通処理
        Public mintInType As Integer
        Public mintInKeta As Integer
        Public mintTAX As Decimal
        Public mdecTAXOutData As Decimal
        Public mdecTAXInData As Decimal
        Public mdecInData As Decimal
        Public mdecOutData As Decimal
        Public mlngInJAN As Long

        ''' <summary>税込額 mdecTAXInData = 税抜額 mdecTAXOutData + tax at mintTAX %.</summary>
        Public Sub subTAXIN()
            mdecTAXInData = mdecTAXOutData + fncRound(mdecTAXOutData * mintTAX / 100)
        End Sub

        ''' <summary>税抜額 mdecTAXOutData = 税込額 mdecTAXInData less the tax it holds at mintTAX %.</summary>
        Public Sub subTAXOut()
            mdecTAXOutData = mdecTAXInData - fncRound(mdecTAXInData * mintTAX / (100 + mintTAX))
        End Sub

        Public Sub sub4Out5In()
            mdecOutData = fncRound(mdecInData)
        End Sub

        Private Function fncRound(ByVal dec As Decimal) As Decimal
            Dim decScale As Decimal = CDec(10 ^ mintInKeta)
            Select Case mintInType
                Case 1
                    Return Math.Round(dec * decScale, MidpointRounding.AwayFromZero) / decScale
                Case 2
                    Return Math.Sign(dec) * Math.Ceiling(Math.Abs(dec) * decScale) / decScale
                Case Else
                    Return Math.Sign(dec) * Math.Floor(Math.Abs(dec) * decScale) / decScale
            End Select
        End Function

        ''' <summary>JAN/EAN check digit: from the right, weights 3 and 1 over the digits before the last (modulo 10).</summary>
        Public Function fncＪＡＮ_Chk() As Boolean
            Dim strJAN As String = mlngInJAN.ToString
            If mlngInJAN <= 0 OrElse strJAN.Length < 2 Then Return False
            Dim intSum As Integer = 0
            For i As Integer = strJAN.Length - 2 To 0 Step -1
                intSum += CInt(strJAN.Substring(i, 1)) * If((strJAN.Length - 2 - i) Mod 2 = 0, 3, 1)
            Next
            Return (10 - intSum Mod 10) Mod 10 = CInt(strJAN.Substring(strJAN.Length - 1))
        End Function
    End Class
End Namespace
