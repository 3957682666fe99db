' Reads and updates shared ClsData fields to interpolate the ClsData.CaSol table and to derive
' solenoid on, off and cycle times and a current cap. CalcTable calls SarchTable to find the
' column pair that brackets an input in one table row, then interpolates another row at that
' point. SolAToN uses CalcTable to turn fSolA into fSolN. The timing functions split a cycle
' across a key count and lengthen times to respect fSolOnMin and fSolOffMin. LimitDataSet either
' copies the first table column for "CYLINDER" or runs SolACheck, which calls CalcAmax and then
' clamps fSolA.
Imports System.Math

Public Class CalcSub

    ' Calc Table 
    Public Function CalcTable(ByVal master As Integer, _
                                  ByVal retDim As Integer, _
                                      ByVal InData As Single, ByRef st As Integer) As Single

        Dim Outdata As Single = 0
        Dim num As Integer = 0

        Try
            ' Straight-line interpolation between columns num and num+1: master values 0 and 10,
            ' retDim values 100 and 200, input 4 gives 10 per unit times 4 plus 100, so 140. An
            ' exception leaves Outdata at whatever it had reached, and the result is rounded to 3
            ' decimals.
            num = SarchTable(master, InData)
            Outdata = (ClsData.CaSol(retDim, num + 1) - ClsData.CaSol(retDim, num)) _
                                   / (ClsData.CaSol(master, num + 1) - ClsData.CaSol(master, num))
            Outdata *= (InData - ClsData.CaSol(master, num))
            Outdata += ClsData.CaSol(retDim, num)

        Catch ex As Exception

        End Try

        Return Val(Outdata.ToString("0.000"))

    End Function

    ' Sarch CanTable 
    Public Function SarchTable(ByVal master As Integer, ByVal InData As Single) As Integer

        Dim num As Integer
        Dim Retdata As Integer = 0

        Try
            ' Rows 2, 4, 6 and 7 are searched as descending, stopping at the first value below
            ' InData. All other rows are searched as ascending, stopping at the first value above
            ' it.
            If master = 2 Or master = 4 Or master = 6 Or master = 7 Then
                For num = 0 To ClsData.CaSol.GetLength(1) - 1
                    If (ClsData.CaSol(master, num) < InData) Then
                        Exit For
                    End If
                Next num

            Else
                For num = 0 To ClsData.CaSol.GetLength(1) - 1
                    If (ClsData.CaSol(master, num) > InData) Then
                        Exit For
                    End If
                Next num
            End If
            ' Steps back to the column before the stop and clamps to length minus 2 so num+1 stays
            ' in range. With an ascending row 0, 10, 20 and input 15, the loop stops at 2 and
            ' returns 1. With no stop, the loop ends at the length and the clamp gives the last
            ' pair.
            If num <> 0 Then
                Retdata = num - 1
            End If

            If Retdata >= (ClsData.CaSol.GetLength(1) - 1) Then
                Retdata = ClsData.CaSol.GetLength(1) - 2
            End If
        Catch ex As Exception

        End Try

        Return Retdata

    End Function

    ' Cycle & Duty ==> Time 
    Public Function CycleDutyCycleTimeToOnTime(ByVal CycleTime As Single, ByVal duty As Single) As Single

        Dim Ontime As Single
        Dim KeyUpdateTime As Integer
        Dim KeyCycleTime As Single

        Ontime = Val((CycleTime * duty).ToString("0.000"))

        If ClsData.iMultKeyMode <> 0 Then
            KeyUpdateTime = ClsData.iSolMultCt
        Else
            KeyUpdateTime = ClsData.iKeyCt
        End If
        KeyCycleTime = Val((CycleTime / KeyUpdateTime).ToString("0.000"))
        ' If one key's share cannot hold the minimum on plus off time, on time becomes the
        ' minimum. Otherwise an on time that fills the share is cut to leave fSolOffMin: cycle 1.0
        ' over 4 keys gives 0.25, and duty 1 gives 0.25 minus fSolOffMin.
        If KeyCycleTime < (ClsData.fSolOffMin + ClsData.fSolOnMin) Then
            Ontime = ClsData.fSolOnMin
        ElseIf Ontime >= KeyCycleTime Then
            Ontime = CSng(Val(KeyCycleTime - ClsData.fSolOffMin).ToString("0.000"))
        End If

        Return Ontime

    End Function

    ' Ontime & Duty ==> Cycletime 
    Public Function OnTimeDutyToCycleTime(ByVal Ontime As Single, ByVal duty As Single) As Single
        ' Adding 0.0005 before formatting rounds half up at the third decimal.
        Dim cycletime As Single = Val(((Ontime / duty) + 0.0005).ToString("0.000"))
        Dim KeyUpdateTime As Integer
        Dim KeyCycleTime As Single

        If ClsData.iMultKeyMode <> 0 Then
            KeyUpdateTime = ClsData.iSolMultCt
        Else
            KeyUpdateTime = ClsData.iKeyCt
        End If
        KeyCycleTime = cycletime / KeyUpdateTime
        ' Stretches the cycle so that each key's share holds the on time plus the minimum off
        ' time.
        If KeyCycleTime - Ontime < ClsData.fSolOffMin Then
            cycletime = (Ontime + ClsData.fSolOffMin) * KeyUpdateTime
        End If
        Return cycletime

    End Function

    ' Set Key Times Y/N
    Public Sub CalcKeySet()
        If ClsData.iMultKeyMode = 1 Then
            ClsData.iKey = ClsData.iSolMultCt
        Else
            ClsData.iKey = ClsData.iKeyCt
        End If
    End Sub

    ' Cycle & On Time => OffTime 
    Public Function CyOnToOff() As Integer
        Dim RetValue As Integer
        ' Off time is one key's share of the cycle, truncated to 3 decimals, minus on time. The
        ' 0.0001 offsets float shortfall before truncation.
        ClsData.fSolOffTime = ToRoundDown(CSng(ClsData.fSolCyTime / ClsData.iKey + 0.0001), 3) - ClsData.fSolOnTime
        ClsData.fSolOffTime = CSng(Math.Round(ClsData.fSolOffTime, 3))
        ' Example: cycle 1.0, iKey 4, on 0.24, minimum 0.02 gives off 0.01, so off becomes 0.02,
        ' cycle becomes 1.04 and the function returns 1.
        If ClsData.fSolOffTime < ClsData.fSolOffMin Then
            ClsData.fSolOffTime = ClsData.fSolOffMin
            ClsData.fSolCyTime = (ClsData.fSolOnTime + ClsData.fSolOffTime) * ClsData.iKey
            RetValue = 1
        Else
            RetValue = 0
        End If
        Return RetValue
    End Function

    ' misc.
    ' Decimal Point after 3 digits round down 
    Public Function ToRoundDown(ByVal dValue As Single, ByVal iDigits As Integer) As Single

        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        ' Truncates toward zero on both signs, so 1.2349 gives 1.234 and -1.2349 gives -1.234.
        If dValue > 0 Then
            Return CSng((System.Math.Floor(dValue * dCoef) / dCoef))
        Else
            Return CSng((System.Math.Ceiling(dValue * dCoef) / dCoef))
        End If

    End Function

    ' Decimal Point after 3 digits round up 
    Public Function ToRoundUp(ByVal dValue As Single, ByVal iDigits As Integer) As Single

        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        ' Rounds toward positive infinity, so -1.2349 gives -1.234.
        Return CSng(System.Math.Ceiling(dValue * dCoef) / dCoef)
    End Function

    '========================================================================================
    ' Sol Upper Limit
    '========================================================================================

    Public Sub LimitDataSet()

        If ClsData.strSolName = "CYLINDER" Then
            ClsData.fSolAMax = ClsData.CaSol(1, 0)
            ClsData.fSolNMax = ClsData.CaSol(0, 0)
            ClsData.fSolA = ClsData.fSolAMax
        Else
            SolACheck()
        End If
    End Sub

    Public Sub CalcAmax(ByVal fl As Integer)
        Dim On_Ratio As Single = 0, Temp As Single

        On_Ratio = ClsData.fSolOnTime / ClsData.fSolCyTime
        Try
            ' Voltage is set before the CYLINDER exit, so it is updated for every name.
            If ClsData.fSolMonV > SolVMoniMin Then
                ClsData.fSolV = ClsData.fSolMonV
            Else
                ClsData.fSolV = SolVMoniMin
            End If
            If ClsData.strSolName = "CYLINDER" Then
                Exit Sub
            End If
            ' The cap starts at 0.9. A nonzero fl can lower it to the square root of the heat
            ' ratio, truncated to 2 decimals: 10 / (0.5 × 25) = 0.8, whose square root 0.894 gives
            ' 0.89.
            ClsData.fSolAMax = CSng(0.9)
            If fl <> 0 Then
                Temp = ClsData.fTempLimitW / (On_Ratio * ClsData.fSolTempR)
                Temp = CSng(Math.Floor(Math.Sqrt(Temp) * 100) / 100)
                If ClsData.fSolAMax > Temp Then
                    ClsData.fSolAMax = Temp
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SolACheck()
        If ClsData.strSolName <> "CYLINDER" Then
            CalcAmax(ClsData.InterLockFl)
        End If
        If ClsData.fSolA > ClsData.fSolAMax Then
            ClsData.fSolA = ClsData.fSolAMax
        End If
    End Sub

    Public Sub SolAToN()
        Try
            ' Uses row 1 as the input axis and row 0 as the output, then truncates the result to 2
            ' decimals.
            ClsData.fSolN = CSng(Math.Floor(CalcTable(1, 0, ClsData.fSolA, 0) * 100) / 100)
        Catch ex As Exception
        End Try
    End Sub
End Class
