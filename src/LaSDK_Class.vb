' Declares the interface to a native logic-analyzer DLL: the entry points, the hardware-mode and
' trigger constants, the TRIG block passed by reference to the trigger and capture calls, and a
' table of hardware IDs with display names. Form1 calls these shared functions in order: init,
' hardware setup, sample count and threshold, trigger, capture, then reading data. Because every
' member is Shared, no instance is ever created.
Imports System.Runtime.InteropServices

Public Class LaSDK_Class
    ''' <summary>
    ''' Values are grouped by hundreds per rate or clock family, and the last digits select the
    ''' channel count; Form1 passes one as the value for SET_TL_MODE.
    ''' </summary>
    Public Enum LA_HW_MODE
        '36CH
        HW_4G_36CH = 0
        HW_4G_18CH = 1
        HW_4G_9CH = 2
        HW_4G_4CH = 3
        HW_2G_36CH = 100
        HW_1600M_4CH = 200
        HW_800M_9CH = 300
        HW_400M_18CH = 400
        HW_200M_36CH = 500 ' Extent to 4G sample rate
        'Counter base
        HW_200M_18CH = 501
        HW_200M_12CH = 502
        HW_200M_9CH = 503
        HW_200M_6CH = 504
        HW_200M_4CH = 505
        HW_200M_2CH = 506
        HW_200M_1CH = 507
        'External clock rate
        HW_EXT_35CH = 600
        HW_EXT_18CH = 601
        HW_EXT_12CH = 602
        HW_EXT_9CH = 603
        HW_EXT_6CH = 604
        HW_EXT_4CH = 605
        HW_EXT_2CH = 606
        HW_EXT_1CH = 607
    End Enum

    ''' <summary>
    ''' Pairs the numeric ID from ulaSDKGetLaID with a display name.
    ''' </summary>
    Public Structure HW_INFO
        Public Sub New(id As Short, name As String)
            wID = id
            pName = name
        End Sub
        Public wID As Short
        Public pName As String
    End Structure

    ''' <summary>
    ''' Fields marshal in declaration order: eight integers, then the fixed-size arrays. The native
    ''' side reads this layout, so reordering fields changes what it sees.
    ''' </summary>
    Public Structure TRIG
        Public iFlag As Integer
        Public iDelay As Integer          ' Pretrigger    
        Public iWidth As Integer          ' Unit Sample 
        Public iPassCount As Integer      ' 0 ~ num  (Trigger detect count)
        Public iFreq As Integer           ' Unit (Hz)
        Public iFreqHi As Integer         ' For Over 4G
        Public iExtClk As Integer         ' Unit (Hz)
        Public iTrPos As Integer          ' Trigger position :  1 ~ 100 % before trigger set
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Public lpiCont() As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)> Public lpbTrigData() As Byte

        ''' <summary>
        ''' ReDim takes upper bounds, giving 16 and 1024 elements to match the SizeConst values
        ''' above.
        ''' </summary>
        Public Sub Initialize()
            ReDim lpiCont(15)
            ReDim lpbTrigData(1023)
        End Sub
    End Structure

    Public Shared ReadOnly TL_MAX_CH_SIZE As Integer = 36

    ''' <summary>
    ''' These values are for ulaSDKSetChTrigger's iCondLogic argument.
    ''' </summary>
    Public Shared ReadOnly TR_CONTINUE As Integer = 0
    Public Shared ReadOnly TR_DISCONTINUE As Integer = 1
    Public Shared ReadOnly TR_END As Integer = 2

    ''' <summary>
    ''' These even codes are for the iTrig argument of ulaSDKSetChTrigger.
    ''' </summary>
    Public Shared ReadOnly LA_TRIG_LOW As Integer = 0
    Public Shared ReadOnly LA_TRIG_FALLING As Integer = 2             'It must be select one time of channel setting.
    Public Shared ReadOnly LA_TRIG_RISING As Integer = 4              'It must be select one time of channel setting.
    Public Shared ReadOnly LA_TRIG_HIGH As Integer = 6
    Public Shared ReadOnly LA_TRIG_DONT_CARE As Integer = 8
    Public Shared ReadOnly LA_TRIG_CHANGE As Integer = 10

    Public Shared ReadOnly TR_ONELEVEL As Integer = 0
    Public Shared ReadOnly TR_MULTILEVEL As Integer = 1
    Public Shared ReadOnly TR_DUALCOND As Integer = 2
    ''' <summary>
    ''' Used as the iIndex of ulaSDKSetHwInfo.
    ''' </summary>
    Public Shared ReadOnly SET_TL_MODE As Integer = 5
    Public Shared ReadOnly TR_DBLMODE As Integer = 1
    ''' <summary>
    ''' Form1 assigns this to TRIG.iFlag before capturing.
    ''' </summary>
    Public Shared ReadOnly TR_PRETRIG As Integer = 2

    ''' <summary>
    ''' The final entry, with ID 0 and an empty name, marks the end; Form1's search loop relies on
    ''' it to stop.
    ''' </summary>
    Public Shared ReadOnly m_InfoLst As HW_INFO() = New HW_INFO() {New HW_INFO(8246, "TL2036"), New HW_INFO(8502, "TL2136"), New HW_INFO(8758, "TL2236"), New HW_INFO(10294, "TL2036E"), New HW_INFO(11318, "TL2136B"), New HW_INFO(11574, "TL2236B"), New HW_INFO(11830, "TL2236B+"), New HW_INFO(8216, "TL2018E"), New HW_INFO(8472, "TL2118E"), New HW_INFO(4146, "LA1032"), New HW_INFO(8242, "LA2032"), New HW_INFO(8498, "LA2132"), New HW_INFO(8548, "LA2164"), New HW_INFO(4374, "PKLA1116"), New HW_INFO(4630, "PKLA1216"), New HW_INFO(5654, "PKLA1616"), New HW_INFO(0, "")}

    'The function prototype of API functions
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKInit() As Boolean
    End Function
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKClose() As Boolean
    End Function
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKThreshold(ByVal iPod As Integer, ByVal iThres_mV As Integer) As Boolean
    End Function
    ''' <summary>
    ''' The result is compared against HW_INFO.wID.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKGetLaID() As Integer
    End Function
    ''' <summary>
    ''' Polled by Form1's timer until the armed capture completes.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKIsCaptureReady() As Boolean
    End Function
    ''' <summary>
    ''' TRIG is passed ByRef, so changes the native code makes are copied back into the caller's
    ''' structure.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKClearTrigger(ByRef lptr As TRIG) As Boolean
    End Function
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKSetChTrigger(ByRef lptr As TRIG, ByVal iLevel As Integer, ByVal iCh As Integer, ByVal iTrig As Integer, ByVal iCondLogic As Integer) As Boolean
    End Function
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKCapture(ByRef lptr As TRIG) As Boolean
    End Function
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKStopCapture() As Boolean
    End Function
    ''' <summary>
    ''' The UInteger array is blittable, so the native code writes into it directly. lpiSize is
    ''' ByRef and may come back changed.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKGetBusData(ByVal iMSB As Integer, ByVal iLSB As Integer, ByVal pUserData() As UInteger, ByRef lpiSize As Integer, ByVal iStartSamplePos As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Reads a single channel rather than a bit range, with the same buffer and size rules as
    ''' ulaSDKGetBusData.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKGetChData(ByVal iCh As Integer, ByVal pUserData() As UInteger, ByRef lpiSize As Integer, ByVal iStartSamplePos As Integer) As Boolean
    End Function
    ''' <summary>
    ''' iValue is passed by reference. When Form1 passes a constant, VB copies it into a temporary,
    ''' so any value written back is lost.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKSetHwInfo(ByVal iIndex As Integer, ByRef iValue As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Form1 passes this result straight to ulaSDKSetSamplesNum.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKGetMaxSamplesNum() As Integer
    End Function
    ''' <summary>
    ''' ReadDataFromLA uses this to size its buffer.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKGetSamplesNum() As Integer
    End Function
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKSetSamplesNum(ByVal iSize As Integer) As Boolean
    End Function
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKGetBufferSizeInBytes() As Integer
    End Function
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKGetLastError() As Integer
    End Function
    ''' <summary>
    ''' With no CharSet given, the path string marshals as ANSI.
    ''' </summary>
    <DllImport("LASDK.dll")> _
    Public Shared Function ulaSDKSaveAsLawFile(ByVal szFilePathName As String) As Boolean
    End Function

End Class
