Imports System.IO

''' <summary>
''' Jobs 1 and 10: SETTING.ini saved on closing and read back on the next start, through the
''' native stand-in for kernel32's profile functions (LD_PRELOAD).
''' </summary>
Public Class IniDataTests
    Implements IDisposable

    ''' <summary>
    ''' SETTING.ini sits in the program's start folder. The constructor and Dispose both delete it,
    ''' so each test starts with no file and leaves none behind.
    ''' </summary>
    Private ReadOnly IniFile As String = Path.Combine(Application.StartupPath, "SETTING.ini")

    Public Sub New()
        File.Delete(IniFile)
        ' SwComPara is emptied so that the asserts see only the units that this test's Initialize
        ' loads.
        SwComPara = {}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(IniFile)
        SwComPara = {}
        iSolDSW = 0
        ' These are shared module variables that live for the whole test run, so Dispose puts back
        ' the values that later tests start from.
        ClsCom.com = "" : ClsCom.baud_rate = 0 : ClsCom.parity = 0 : ClsCom.datalength = 0 : ClsCom.stopbit = 0 : ClsCom.ReadTimeout = 0
        ClsData.lPresetCt = 100000 : ClsData.iKeyCt = 8 : ClsData.fSolA = 0.3 : ClsData.fCountPSec = 1.0
        ClsData.iSwMoniFl = 0 : ClsData.MoniBit = &HFF
    End Sub

    <Fact>
    Public Sub ClosingSavesAndNextStartLoads()
        Dim ini As New IniData
        ini.Initialize()
        ClsCom.com = "/dev/ttyX1" : ClsCom.baud_rate = 38400 : ClsCom.parity = 0 : ClsCom.datalength = 8 : ClsCom.stopbit = 1 : ClsCom.ReadTimeout = 700
        iSolDSW = &H13
        ClsData.lPresetCt = 4321 : ClsData.iKeyCt = 6 : ClsData.fSolA = 0.45 : ClsData.fCountPSec = 2.5
        ClsData.iSwMoniFl = 1 : ClsData.MoniBit = &H3C : ClsData.strSolName = "CA-174709"
        ini.IniSaveComSw()
        ini.IniSave()

        ' The COM values and SwComPara are wiped before the second Initialize, so the asserts
        ' below pass only if the values came back from the file.
        ClsCom.com = "" : ClsCom.baud_rate = 0 : ClsCom.ReadTimeout = 0
        SwComPara = {}
        Dim ini2 As New IniData
        ini2.Initialize()
        Assert.Equal("/dev/ttyX1", ClsCom.com)
        Assert.Equal(38400, ClsCom.baud_rate)
        Assert.Equal(700, ClsCom.ReadTimeout)
        Dim unit As ClsSwPara = SwComPara(3)
        Assert.Equal("/dev/ttyX1", unit.ComNo)
        Assert.Equal("CA-174709", unit.strSolName)
        Assert.Equal(4321UI, unit.lPresetCt)
        Assert.Equal(6US, unit.iKeyCt)
        Assert.Equal(0.45F, unit.fSolA)
        Assert.Equal(2.5F, unit.fCountPSec)
        Assert.Equal(1, unit.iSwMoniFl)
        Assert.Equal(CByte(&H3C), unit.MoniBit)
        Assert.Equal(200UI, SwComPara(0).lPresetCt)
        Assert.Contains("[SOLENOID]", File.ReadAllText(IniFile))
    End Sub

    <Fact>
    Public Sub UnsetValuesKeepDefaultsAndABadValueEndsOnlyTheUnits()
        File.WriteAllText(IniFile, "[STS00]" & vbCrLf & "試験回数=none" & vbCrLf & "キー数=0" & vbCrLf & "Sol_mA=" & vbCrLf &
                          "打鍵頻度=2.5" & vbCrLf & "[STS01]" & vbCrLf & "SOL名称=CYLINDER" & vbCrLf & "試験回数=abc" & vbCrLf &
                          "キー数=4" & vbCrLf & "[COM]" & vbCrLf & "No=COM9" & vbCrLf)
        ClsCom.com = "COM1"
        Dim ini As New IniData
        ini.Initialize()
        ' Traced through the file: in STS00, none, 0 and the empty value leave the defaults 200, 8
        ' and 0.3, while 2.5 is read. STS01 keeps its name but not キー数=4, so reading stopped at
        ' abc. No unit 2 is made, and [COM] is still read, replacing COM1 with COM9.
        Assert.Equal(200UI, SwComPara(0).lPresetCt)
        Assert.Equal(8US, SwComPara(0).iKeyCt)
        Assert.Equal(0.3F, SwComPara(0).fSolA)
        Assert.Equal(2.5F, SwComPara(0).fCountPSec)
        Assert.Equal("CYLINDER", SwComPara(1).strSolName)
        Assert.Equal(8US, SwComPara(1).iKeyCt)
        Assert.Null(SwComPara(2))
        Assert.Equal("COM9", ClsCom.com)
    End Sub

End Class
