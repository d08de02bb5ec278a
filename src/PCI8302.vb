' Declares the PCI8302 driver DLL to VB as a single module, with its AD settings structures,
' numeric codes, FIFO sizes and Declare entry points. The handles tie the calls together. The
' IntPtr from PCI8302_CreateDevice is the hDevice of every device call. The one from
' PCI8302_CreateFileObject is the hFileObject of every file call. The one from
' PCI8302_CreateSystemEvent goes to PCI8302_InitDeviceIntAD and PCI8302_ReleaseSystemEvent. AD
' data comes back through two sets of calls: the Pro set, with a status query and two read forms,
' and the Int set, which is given an event when it is initialised.
Option Strict Off
Option Explicit On
''' <summary>
''' Module members are shared and visible across the project without qualification, so callers use
''' the constants and Declares by their bare names.
''' </summary>
Module PCI8302
    '********************************************************************
    '* Project      : Win32 DLL For Win9x/Me/2000/XP     PCI8302 support                     *
    '*                                                                  *
    '* Module Name  : PCI8302.BAS                                       *
    '*                                                                  *
    '* Abstract     : type defination and function declare             *
    '*                                                                  *
    '* Rev History  : March 2006, Initial version                       *
    '*                                                                  *
    '********************************************************************
    '***************************************************
    '--------------------------------------
    'Type defination for PCI8302 AD
    Structure PCI8302_PARA_AD
        ''' <summary>
        ''' Passed ByRef to the driver, so these fields are marshaled in declaration order as 32-bit
        ''' integers. Reordering, adding or retyping any field changes the layout the driver reads.
        ''' </summary>
        Dim ADMode As Integer   'SEQUENCE-0   GROUP-1 
        '----------------------
        'SEQUENCE mode use the following parameter
        Dim FirstChannel As Integer
        Dim LastChannel As Integer
        Dim Frequency As Integer 'unit=Hz
        '----------------
        'GROUP mode use the following parameter
        Dim GroupInterval As Integer 'unit=us                         
        Dim LoopsOfGroup As Integer
        '----------------------------
        'general for both SEQUENCE & GROUP modes
        Dim Gains As Integer
        '        PCI8302_GAINS_1MULT=0
        '       PCI8302_GAINS_2MULT=1
        '       PCI8302_GAINS_4MULT=2
        '       PCI8302_GAINS_8MULT=3
        Dim InputRange As Integer
        '        PCI8302_INPUT_N10000_P10000mV=0
        '       PCI8302_INPUT_N5000_P5000mV=1
        '       PCI8302_INPUT_N2500_P2500mV=2
        '       PCI8302_INPUT_0_P10000mV=3
        '-----
        Dim TriggerMode As Integer
        '       PCI8302_TRIGMODE_SOFT    =0
        '       PCI8302_TRIGMODE_POST    =1
        Dim TriggerType As Integer
        '       PCI8302_TRIGTYPE_EDGE   =0
        '       PCI8302_TRIGTYPE_PULSE  =1
        Dim TriggerDir As Integer
        '       PCI8302_TRIGDIR_NEGATIVE =0
        '       PCI8302_TRIGDIR_POSITIVE  =1
        '       PCI8302_TRIGDIR_POSIT_NEGAT  =2
        '----
        Dim ClockSource As Integer
        '    PCI8302_CLOCKSRC_IN=0
        '    PCI8302_CLOCKSRC_OUT=1
        Dim bClockOutput As Integer        '=0-disable,=1-enable
        Dim GroundingMode As Integer
        '      PCI8302_GNDMODE_SE=0
        '      PCI8302_GNDMODE_DI=1
    End Structure
    ''' <summary>
    ''' Filled by PCI8302_GetDevStatusProAD through a ByRef argument, so member order and the 4-byte
    ''' Integer type must stay as declared.
    ''' </summary>
    Structure PCI8302_STATUS_AD
        Dim bNotEmpty As Integer
        Dim bHalf As Integer
        Dim bOverflow As Integer
    End Structure
    '--------------------------------
    'For PCI8302_PARA_AD
    Public Const PCI8302_ADMODE_SEQUENCE As Integer = 0
    ''' <summary>
    ''' Codes for ADMode. They repeat the values listed beside the fields of PCI8302_PARA_AD, so the
    ''' two lists must be changed together.
    ''' </summary>
    Public Const PCI8302_ADMODE_GROUP As Integer = 1
    ''' <summary>
    ''' Codes for InputRange. The name gives the span in mV, e.g. N5000_P5000mV is -5000 to +5000 mV
    ''' and 0_P10000mV is 0 to +10000 mV.
    ''' </summary>
    Public Const PCI8302_INPUT_N10000_P10000mV As Integer = 0
    Public Const PCI8302_INPUT_N5000_P5000mV As Integer = 1
    Public Const PCI8302_INPUT_N2500_P2500mV As Integer = 2
    Public Const PCI8302_INPUT_0_P10000mV As Integer = 3
    ''' <summary>
    ''' Codes for Gains, in order 0 to 3 for multipliers 1, 2, 4 and 8.
    ''' </summary>
    Public Const PCI8302_GAINS_1MULT As Integer = 0
    Public Const PCI8302_GAINS_2MULT As Integer = 1
    Public Const PCI8302_GAINS_4MULT As Integer = 2
    Public Const PCI8302_GAINS_8MULT As Integer = 3
    ''' <summary>
    ''' Codes for TriggerMode, TriggerType and TriggerDir, matching the lists inside
    ''' PCI8302_PARA_AD.
    ''' </summary>
    Public Const PCI8302_TRIGMODE_SOFT As Integer = 0
    Public Const PCI8302_TRIGMODE_POST As Integer = 1
    Public Const PCI8302_TRIGTYPE_EDGE As Integer = 0
    Public Const PCI8302_TRIGTYPE_PULSE As Integer = 1
    Public Const PCI8302_TRIGDIR_NEGATIVE As Integer = 0
    Public Const PCI8302_TRIGDIR_POSITIVE As Integer = 1
    Public Const PCI8302_TRIGDIR_POSIT_NEGAT As Integer = 2
    ''' <summary>
    ''' Codes for ClockSource and bClockOutput.
    ''' </summary>
    Public Const PCI8302_CLOCKSRC_IN As Integer = 0
    Public Const PCI8302_CLOCKSRC_OUT As Integer = 1
    Public Const PCI8302_CLOCKOUT_DISABLE As Integer = 0
    Public Const PCI8302_CLOCKOUT_ENABLE As Integer = 1
    Public Const PCI8302_GNDMODE_SE As Integer = 0
    Public Const PCI8302_GNDMODE_DI As Integer = 1
    '-----------------------
    'For PCI8302_WriteDeviceDA
    Public Const PCI8302_OUTPUT_0_P5000mV As Integer = 0
    Public Const PCI8302_OUTPUT_0_P10000mV As Integer = 1
    Public Const PCI8302_OUTPUT_0_P10800mV As Integer = 2
    Public Const PCI8302_OUTPUT_N5000_P5000mV As Integer = 3
    Public Const PCI8302_OUTPUT_N10000_P10000mV As Integer = 4
    Public Const PCI8302_OUTPUT_N10800_P10800mV As Integer = 5
    ' For PCI8302_Create/OpenFileObject
    Public Const PCI8302_modeRead As Integer = &H0
    Public Const PCI8302_modeWrite As Integer = &H1
    Public Const PCI8302_modeReadWrite As Integer = &H2
    Public Const PCI8302_modeCreate As Integer = &H1000
    Public Const PCI8302_typeText As Integer = &H4000
    '--------------------
    Public Const FIFO_IDT7202_LENGTH As Integer = 1024
    Public Const FIFO_IDT7203_LENGTH As Integer = 2048
    Public Const FIFO_IDT7204_LENGTH As Integer = 4096
    Public Const FIFO_IDT7205_LENGTH As Integer = 8192
    Public Const FIFO_IDT7206_LENGTH As Integer = 16384
    Public Const FIFO_IDT7207_LENGTH As Integer = 32768
    ''' <summary>
    ''' 4096 * 4 = 16384 words.
    ''' </summary>
    Public Const AD_FIFO_FULL_LENGTH As Integer = FIFO_IDT7204_LENGTH * 4
    ''' <summary>
    ''' VB's "/" always yields a Double, so this is 8192.0. Option Strict Off lets it pass
    ''' implicitly to the UInteger nFifoHalfLength of PCI8302_InitDeviceIntAD.
    ''' </summary>
    Public Const AD_FIFO_HALF_LENGTH As Double = AD_FIFO_FULL_LENGTH / 2
    '--------------------
    Public Const PCI8302_REG_MEM_PLXCHIP As Integer = 0
    Public Const PCI8302_REG_IO_PLXCHIP As Integer = 1
    ''' <summary>
    ''' Lib "PCI8302" loads PCI8302.dll through the normal DLL search, and Ansi marshals every
    ''' String argument in this module as single-byte text. The returned handle is the hDevice for
    ''' the device calls below.
    ''' </summary>
    Declare Ansi Function PCI8302_CreateDevice Lib "PCI8302" (ByVal DeviceLgcID As Integer) As IntPtr
    Declare Ansi Function PCI8302_GetDeviceCount Lib "PCI8302" (ByVal hDevice As IntPtr) As Integer
    Declare Ansi Function PCI8302_GetDeviceCurrentID Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef DeviceLgcID As Integer, ByRef DevicePhysID As Integer) As Boolean
    Declare Ansi Function PCI8302_ListDeviceDlg Lib "PCI8302" (ByVal hDevice As IntPtr) As Boolean
    ''' <summary>
    ''' Takes the handle from PCI8302_CreateDevice.
    ''' </summary>
    Declare Ansi Function PCI8302_ReleaseDevice Lib "PCI8302" (ByVal hDevice As IntPtr) As Boolean

    ''' <summary>
    ''' Returns UInteger while taking an Integer frequency, so the result must be read unsigned.
    ''' </summary>
    Declare Ansi Function PCI8302_SetDevFrequencyAD Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal nFrequency As Integer) As UInteger
    ''' <summary>
    ''' ByRef lets the driver read the whole structure in place. A settings variable set up with the
    ''' codes above is what goes in.
    ''' </summary>
    Declare Ansi Function PCI8302_InitDeviceProAD Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef pADPara As PCI8302_PARA_AD) As Boolean
    Declare Ansi Function PCI8302_StartDeviceProAD Lib "PCI8302" (ByVal hDevice As IntPtr) As Boolean
    ''' <summary>
    ''' Pass the first element of a UInt16 array, e.g. buf(0), so the driver gets that array's
    ''' address. Size it to at least nReadSizeWords elements. nRetSizeWords comes back with the
    ''' count actually read.
    ''' </summary>
    Declare Ansi Function PCI8302_ReadDeviceProAD_Npt Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef ADBuffer As UInt16, ByVal nReadSizeWords As Integer, ByRef nRetSizeWords As Integer) As Boolean
    Declare Ansi Function PCI8302_GetDevStatusProAD Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef pADStatus As PCI8302_STATUS_AD) As Boolean
    ''' <summary>
    ''' Same buffer rule as PCI8302_ReadDeviceProAD_Npt: the size is in 16-bit words, not bytes.
    ''' </summary>
    Declare Ansi Function PCI8302_ReadDeviceProAD_Half Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef ADBuffer As UInt16, ByVal nReadSizeWords As Integer, ByRef nRetSizeWords As Integer) As Boolean
    Declare Ansi Function PCI8302_StopDeviceProAD Lib "PCI8302" (ByVal hDevice As IntPtr) As Boolean
    Declare Ansi Function PCI8302_ReleaseDeviceProAD Lib "PCI8302" (ByVal hDevice As IntPtr) As Boolean
    '---------
    Declare Ansi Function PCI8302_InitDeviceIntAD Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal hEvent As IntPtr, ByVal nFifoHalfLength As UInteger, ByRef pADPara As PCI8302_PARA_AD) As Boolean
    Declare Ansi Function PCI8302_StartDeviceIntAD Lib "PCI8302" (ByVal hDevice As IntPtr) As Boolean
    ''' <summary>
    ''' Same buffer rule as the Pro reads: first array element ByRef, sizes in words.
    ''' </summary>
    Declare Ansi Function PCI8302_ReadDeviceIntAD Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef pADBuffer As UInt16, ByVal nReadSizeWords As Integer, ByRef nRetSizeWords As Integer) As Boolean
    Declare Ansi Function PCI8302_StopDeviceIntAD Lib "PCI8302" (ByVal hDevice As IntPtr) As Boolean
    Declare Ansi Function PCI8302_ReleaseDeviceIntAD Lib "PCI8302" (ByVal hDevice As IntPtr) As Boolean

    ''' <summary>
    ''' All three take the structure ByRef, so Load and Reset can write their values into the
    ''' caller's variable.
    ''' </summary>
    Declare Ansi Function PCI8302_SaveParaAD Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef pADPara As PCI8302_PARA_AD) As Boolean
    Declare Ansi Function PCI8302_LoadParaAD Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef pADPara As PCI8302_PARA_AD) As Boolean
    Declare Ansi Function PCI8302_ResetParaAD Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef pADPara As PCI8302_PARA_AD) As Boolean

    ''' <summary>
    ''' OutputRange takes one of the PCI8302_OUTPUT_* codes. nDAData is a 16-bit Short, so callers
    ''' with a wider value must narrow it first.
    ''' </summary>
    Declare Ansi Function PCI8302_WriteDeviceDA Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal OutputRange As Integer, ByVal nDAData As Short, ByVal nDAChannel As Integer) As Boolean

    ''' <summary>
    ''' ByRef hands the driver the address of the caller's Byte. The Get and Ret calls below return
    ''' their states through the same kind of argument.
    ''' </summary>
    Declare Ansi Function PCI8302_SetDeviceDO Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef bDOSts As Byte) As Boolean
    Declare Ansi Function PCI8302_GetDeviceDI Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef bDISts As Byte) As Boolean
    Declare Ansi Function PCI8302_RetDeviceDO Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef bDOSts As Byte) As Boolean

    ''' <summary>
    ''' RegisterID takes PCI8302_REG_MEM_PLXCHIP or PCI8302_REG_IO_PLXCHIP. Both addresses come back
    ''' through ByRef UInteger arguments.
    ''' </summary>
    Declare Ansi Function PCI8302_GetDeviceAddr Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef LinearAddr As UInteger, ByRef PhysAddr As UInteger, ByVal RegisterID As Integer) As Boolean
    ''' <summary>
    ''' Same buffer rule as the AD reads: pass the first element of a UInteger array with room for
    ''' every base address register of the card (a PCI function has six).
    ''' </summary>
    Declare Ansi Function PCI8302_GetDeviceBar Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef pulPCIBar As UInteger) As Boolean
    '-----------
    Declare Ansi Function PCI8302_GetDevVersion Lib "PCI8302" (ByVal hDevice As IntPtr, ByRef pulFmwVersion As UInteger, ByRef pulDriverVersion As UInteger) As Boolean

    '----------------------
    Declare Ansi Function PCI8302_WriteRegisterByte Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal LinearAddr As UInteger, ByVal OffsetBytes As UInteger, ByVal Value As Byte) As Boolean
    ''' <summary>
    ''' LinearAddr is the linear address from PCI8302_GetDeviceAddr, and OffsetBytes is added as a
    ''' byte offset. Width follows the name: Byte, Word (16 bits) or ULong (32 bits).
    ''' </summary>
    Declare Ansi Function PCI8302_WriteRegisterWord Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal LinearAddr As UInteger, ByVal OffsetBytes As UInteger, ByVal Value As UInt16) As Boolean
    Declare Ansi Function PCI8302_WriteRegisterULong Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal LinearAddr As UInteger, ByVal OffsetBytes As UInteger, ByVal Value As UInteger) As Boolean

    ''' <summary>
    ''' Reads return the value itself rather than a success flag, so a failed read cannot be told
    ''' apart from a read of that value.
    ''' </summary>
    Declare Ansi Function PCI8302_ReadRegisterByte Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal LinearAddr As UInteger, ByVal OffsetBytes As UInteger) As Byte
    Declare Ansi Function PCI8302_ReadRegisterWord Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal LinearAddr As UInteger, ByVal OffsetBytes As UInteger) As UInt16
    Declare Ansi Function PCI8302_ReadRegisterULong Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal LinearAddr As UInteger, ByVal OffsetBytes As UInteger) As UInteger

    '--------------------
    Declare Ansi Function PCI8302_WritePortByte Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal Value As Byte) As Boolean
    ''' <summary>
    ''' Port writes take the port number directly rather than a base address plus offset, with the
    ''' same three widths as the register writes.
    ''' </summary>
    Declare Ansi Function PCI8302_WritePortWord Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal Value As UInt16) As Boolean
    Declare Ansi Function PCI8302_WritePortULong Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal Value As UInteger) As Boolean

    ''' <summary>
    ''' As with the register reads, the value is the return and there is no success flag.
    ''' </summary>
    Declare Ansi Function PCI8302_ReadPortByte Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal nPort As UInteger) As Byte
    Declare Ansi Function PCI8302_ReadPortWord Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal nPort As UInteger) As UInt16
    Declare Ansi Function PCI8302_ReadPortULong Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal nPort As UInteger) As UInteger
    '--------------------
    '---------------------
    Declare Ansi Function PCI8302_CreateFileObject Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal strFileName As String, ByVal Mode As Integer) As IntPtr
    ''' <summary>
    ''' The buffer is UInt16 words but the size is in bytes, so n words needs n * 2, e.g. 1024 words
    ''' means nWriteSizeBytes = 2048.
    ''' </summary>
    Declare Ansi Function PCI8302_WriteFile Lib "PCI8302" (ByVal hFileObject As IntPtr, ByRef pDataBuffer As UInt16, ByVal nWriteSizeBytes As Integer) As Boolean
    ''' <summary>
    ''' nOffsetBytes and nReadSizeBytes are both in bytes. Reading 512 words from word 100 means an
    ''' offset of 200 and a size of 1024.
    ''' </summary>
    Declare Ansi Function PCI8302_ReadFile Lib "PCI8302" (ByVal hFileObject As IntPtr, ByRef pDataBuffer As UInt16, ByVal nOffsetBytes As Integer, ByVal nReadSizeBytes As Integer) As Boolean
    Declare Ansi Function PCI8302_SetFileOffset Lib "PCI8302" (ByVal hFileObject As IntPtr, ByVal nOffsetBytes As Integer) As Boolean
    ''' <summary>
    ''' The length comes back as UInteger, so keep it unsigned when comparing with the Integer
    ''' offsets above.
    ''' </summary>
    Declare Ansi Function PCI8302_GetFileLength Lib "PCI8302" (ByVal hFileObject As IntPtr) As UInteger
    Declare Ansi Function PCI8302_ReleaseFile Lib "PCI8302" (ByVal hFileObject As IntPtr) As Boolean
    '--------------------
    Declare Ansi Function PCI8302_GetDiskFreeBytes Lib "PCI8302" (ByVal strDiskName As String) As ULong
    '--------------------
    Declare Ansi Function PCI8302_CreateSystemEvent Lib "PCI8302" () As IntPtr
    ''' <summary>
    ''' Releases the handle returned by PCI8302_CreateSystemEvent.
    ''' </summary>
    Declare Ansi Function PCI8302_ReleaseSystemEvent Lib "PCI8302" (ByVal hEvent As IntPtr) As Boolean
    '--------------------
    Declare Ansi Function PCI8302_DelayTimeUs Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal nTimeUs As Integer) As Boolean

    '-------------------- 
    Declare Ansi Function PCI8302_SaveParaInt Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal strParaName As String, ByVal nValue As Integer) As Boolean
    ''' <summary>
    ''' The default goes in as Integer but the result comes back as UInteger. Assigning it to an
    ''' Integer throws OverflowException for values above 2147483647.
    ''' </summary>
    Declare Ansi Function PCI8302_LoadParaInt Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal strParaName As String, ByVal nDefaultVal As Integer) As UInteger
    Declare Ansi Function PCI8302_SaveParaString Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal strParaName As String, ByVal strParaVal As String) As Boolean
    ''' <summary>
    ''' Every String here goes ByVal, which a Declare passes as the text itself. The driver writes the
    ''' loaded value into strParaVal, which is copied back: give it room first, e.g. Space(256).
    ''' </summary>
    Declare Ansi Function PCI8302_LoadParaString Lib "PCI8302" (ByVal hDevice As IntPtr, ByVal strParaName As String, ByVal strParaVal As String, ByVal strDefaultVal As String) As Boolean

    '--------------------   
    ''' <summary>
    ''' strErrorMsg gets the message as strParaVal of PCI8302_LoadParaString gets its value.
    ''' </summary>
    Declare Ansi Function PCI8302_GetLastErrorEx Lib "PCI8302" (ByVal strFuncName As String, ByVal strErrorMsg As String) As UInteger
    ''' <summary>
    ''' Takes the same function name that PCI8302_GetLastErrorEx is given.
    ''' </summary>
    Declare Ansi Function PCI8302_RemoveLastErrorEx Lib "PCI8302" (ByVal strFuncName As String) As Boolean
End Module
