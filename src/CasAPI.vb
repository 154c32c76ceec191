' Declares a VB binding to a native smart-card library: PC/SC style constants and structures,
' Declare entries for context, reader, card and transfer calls, memory routines for several card
' families, and one string helper. Data flows by handle. CasEstablishContext writes a context
' handle into its ByRef argument, and the listing, locating and connect calls take that context.
' CasConnectA then writes a card handle, which every transfer, attribute, transaction and memory
' routine takes, so a context must exist before any card can be reached. ParseMultistring splits a
' NUL-separated multi-string, such as a reader list, into an array. The module holds no state
' beyond constants; all handles stay with the caller.
Imports System.Convert
Imports System.Runtime.InteropServices

''' <summary>
''' Being a Module, its members are shared and promoted to the enclosing namespace, so other files
''' call CasConnectA or read SCARD_SHARE_SHARED without a CasAPI qualifier.
''' </summary>
Module CasAPI

    ' // Scope of the resource manager 
    Public Const SCARD_SCOPE_USER = &H0             ' // The context is a user context, and any 
    ' // database operations are performed within the 
    ' // domain of the user. 
    Public Const SCARD_SCOPE_TERMINAL = &H1         ' // The context is that of the current terminal, 
    ' // and any database operations are 
    ' // performed within the domain of that terminal.  
    ' // (Not available on Windows 95/98 or Windows NT 4.0.) 
    Public Const SCARD_SCOPE_SYSTEM = &H2           ' // The context is the system context, and any 
    ' // database operations are performed within the 
    ' // domain of the system.  
    ' // (Not available on Windows 95/98 or Windows NT 4.0.)

    ' // Special value used with functions that return buffers. It indicates 
    ' // that the caller wished the responsibility for freeing these buffers 
    ' // to be delegated to the winscard.  
    Public Const SCARD_AUTOALLOCATE = -1

    ' // Reader group names 
    '// These values are used to list readers in the registry database 
    Public Const SCARD_ALL_READERS = "SCard$AllReaders" & vbNullChar & vbNullChar '// All readers 
    ''' <summary>
    ''' Each group name ends in two NULs, forming a one-entry multi-string; fed to ParseMultistring
    ''' it yields one name and a count of 1, because the second NUL is seen as an empty entry that
    ''' stops the loop.
    ''' </summary>
    Public Const SCARD_DEFAULT_READERS = "SCard$DefaultReaders" & vbNullChar & vbNullChar '// Default reader group 
    Public Const SCARD_LOCAL_READERS = "SCard$LocalReaders" & vbNullChar & vbNullChar '// Local reader group 
    Public Const SCARD_SYSTEM_READERS = "SCard$SystemReaders" & vbNullChar & vbNullChar '// System reader group 

    ' // Provider names 
    ' // These values are used to list providers in the registry database 
    Public Const SCARD_PROVIDER_PRIMARY = &H1     '// Primary provider 
    ''' <summary>
    ''' Provider identifiers go in the dwProviderId argument of CasGetCardTypeProviderNameA and
    ''' CasSetCardTypeProviderNameA; they are plain numbers, not bits.
    ''' </summary>
    Public Const SCARD_PROVIDER_CSP = &H2         '// CSP provider

    '  ' // This is a bitfield used to define the associated communication 
    ' // protocol in use. The mnumonic for the equivalent protocol  
    '  //number is shown in parentheses. 
    Public Const SCARD_PROTOCOL_UNDEFINED = &H0   '  // There is no active protocol. 
    ''' <summary>
    ''' Protocol values are bits, so a set of acceptable protocols is built with Or and the active
    ''' one is tested with And or =.
    ''' </summary>
    Public Const SCARD_PROTOCOL_T0 = &H1         '  // T=0 is the active protocol. (SCARD_PROTOCOL_T0) 
    Public Const SCARD_PROTOCOL_T1 = &H2         '  // T=1 is the active protocol. (SCARD_PROTOCOL_T1) 
    Public Const SCARD_PROTOCOL_RAW = &H10000    '  // Raw is the active protocol. (SCARD_PROTOCOL_RAW) 
    ''' <summary>
    ''' Tx is T0 Or T1, that is 1 Or 2 = 3, the value for dwPreferredProtocols when either protocol
    ''' is acceptable.
    ''' </summary>
    Public Const SCARD_PROTOCOL_Tx = &H3          '  //T=0 or T=1 is the active protocol. 
    '  //(SCARD_PROTOCOL_T0 | SCARD_PROTOCOL_T1) 
    Public Const SCARD_PROTOCOL_DEFAULT = &H80000000     '  //0x80000000 
    ''' <summary>
    ''' SYNC is &amp;H10, a bit separate from T0, T1 and RAW (&amp;H10000), so it can be Or'ed with
    ''' them without overlap.
    ''' </summary>
    Public Const SCARD_PROTOCOL_SYNC = 16 ' //0x00000010 
    ''' <summary>
    ''' OPTIMAL has the same value 0 as UNDEFINED, so a check against 0 cannot tell them apart.
    ''' </summary>
    Public Const SCARD_PROTOCOL_OPTIMAL = 0 ' //0x00000000

    ' // Indicator to end transaction 
    Public Const SCARD_SHARE_EXCLUSIVE = 1       '// Exclusive mode only 
    ''' <summary>
    ''' Share modes are ordinals 1 to 3 for dwShareMode in CasConnectA and CasReconnect; pass
    ''' exactly one, since Or'ing them yields another mode, e.g. EXCLUSIVE Or SHARED = 1 Or 2 = 3 =
    ''' DIRECT.
    ''' </summary>
    Public Const SCARD_SHARE_SHARED = 2          '// Shared mode only 
    Public Const SCARD_SHARE_DIRECT = 3          '// Raw mode only 

    ' // Enumeration of ways to end a smart card transaction.
    Public Const SCARD_LEAVE_CARD = 0    '/*Do not do anything special*/ 
    ''' <summary>
    ''' Dispositions 0 to 3 are ordinals for the dwDisposition argument of CasDisconnect and
    ''' CasEndTransaction, choosing what becomes of the card when the handle or transaction ends.
    ''' </summary>
    Public Const SCARD_RESET_CARD = 1    '/*Reset the card*/
    Public Const SCARD_UNPOWER_CARD = 2  '  // Power down the card 
    Public Const SCARD_EJECT_CARD = 3    '  // Power down the card, and eject the card 

    Public Const MAXIMUM_ATTR_STRING_LENGTH = 32
    Public Const MAXIMUM_SMARTCARD_READERS = 10

    ''' <summary>
    ''' Protocol control header handed to CasTransmit for both send and receive; its two 4-byte
    ''' Integers match the native layout of a protocol id followed by the header's byte length,
    ''' which for this structure alone is 8.
    ''' </summary>
    Public Structure SCARD_IO_REQUEST
        Dim dwProtocol As Integer
        Dim dbPciLength As Integer
    End Structure

    ''' <summary>
    ''' Per-reader record for CasLocateCardsA and CasGetStatusChangeA: szReader names the reader,
    ''' dwCurrentState carries the state the caller last knew, dwEventState is written back using
    ''' the SCARD_STATE_ bits, and cbAtr with rgbAtr hold the card's answer-to-reset.
    ''' </summary>
    Public Structure SCARD_READERSTATEA
        Dim szReader As String
        Dim pvUserData As Integer
        Dim dwCurrentState As Integer
        Dim dwEventState As Integer
        Dim cbAtr As Integer
        ''' <summary>
        ''' VBFixedArray(35) sets the upper bound, not the count, so the array spans indices 0 to
        ''' 35, 36 bytes; only the first cbAtr of them are meaningful.
        ''' </summary>
        <VBFixedArray(35)> Dim rgbAtr() As Byte
        ''' <summary>
        ''' A structure's array field starts as Nothing, so Initialize must run on each instance
        ''' before rgbAtr is indexed or the structure is handed to native code; the ReDim allocates
        ''' the same 36 bytes.
        ''' </summary>
        Public Sub Initialize()
            ReDim rgbAtr(35)
        End Sub

    End Structure

    ''' <summary>
    ''' Card states are ordinals 0 to 6, unlike the SCARD_STATE_ bits further down, so compare them
    ''' with =; for instance PRESENT And POWERED would be 2 And 4 = 0.
    ''' </summary>
    Public Const SCARD_UNKNOWN = 0
    Public Const SCARD_ABSENT = 1
    Public Const SCARD_PRESENT = 2
    Public Const SCARD_SWALLOWED = 3
    Public Const SCARD_POWERED = 4
    Public Const SCARD_NEGOTIABLE = 5
    Public Const SCARD_SPECIFIC = 6

    ''' <summary>
    ''' Power actions are ordinals 0 to 2; pick one rather than combining them.
    ''' </summary>
    Public Const SCARD_POWER_DOWN = 0
    Public Const SCARD_COLD_RESET = 1
    Public Const SCARD_WARM_RESET = 2

    ''' <summary>
    ''' Device type already shifted into the upper 16 bits: 3211264 is &amp;H310000, the base each
    ''' IOCTL value below is built on.
    ''' </summary>
    Public Const FILE_DEVICE_SMARTCARD = 3211264

    ''' <summary>
    ''' Each control code is FILE_DEVICE_SMARTCARD plus four times a function number, the Windows
    ''' control-code layout with buffered method and any access; e.g. 3211284 − 3211264 = 20 = 4 × 5
    ''' for TRANSMIT. These codes go in the dwControlCode argument of CasControl.
    ''' </summary>
    Public Const IOCTL_SMARTCARD_POWER = 3211268
    Public Const IOCTL_SMARTCARD_GET_ATTRIBUTE = 3211272
    Public Const IOCTL_SMARTCARD_SET_ATTRIBUTE = 3211276
    Public Const IOCTL_SMARTCARD_CONFISCATE = 3211280
    Public Const IOCTL_SMARTCARD_TRANSMIT = 3211284
    Public Const IOCTL_SMARTCARD_EJECT = 3211288
    Public Const IOCTL_SMARTCARD_SWALLOW = 3211292
    Public Const IOCTL_SMARTCARD_IS_PRESENT = 3211304
    Public Const IOCTL_SMARTCARD_IS_ABSENT = 3211308
    Public Const IOCTL_SMARTCARD_SET_PROTOCOL = 3211312
    Public Const IOCTL_SMARTCARD_GET_STATE = 3211320
    Public Const IOCTL_SMARTCARD_GET_LAST_ERROR = 3211324

    ''' <summary>
    ''' Attribute classes occupy the upper 16 bits of an attribute id, and the tag within the class
    ''' is Or'ed into the lower 16.
    ''' </summary>
    Public Const SCARD_CLASS_VENDOR_INFO = &H10000
    Public Const SCARD_CLASS_COMMUNICATIONS = &H20000
    Public Const SCARD_CLASS_PROTOCOL = &H30000
    Public Const SCARD_CLASS_POWER_MGMT = &H40000
    Public Const SCARD_CLASS_SECURITY = &H50000
    Public Const SCARD_CLASS_MECHANICAL = &H60000
    Public Const SCARD_CLASS_VENDOR_DEFINED = &H70000
    Public Const SCARD_CLASS_IFD_PROTOCOL = &H80000
    Public Const SCARD_CLASS_ICC_STATE = &H90000
    Public Const SCARD_CLASS_SYSTEM = &H7FFF0000

    ''' <summary>
    ''' Worked example: &amp;H10000 Or &amp;H100 = &amp;H10100, decimal 65792, passed as dwAttrId to
    ''' CasGetAttrib or CasSetAttrib; class and tag bits never overlap, so Or equals addition here.
    ''' </summary>
    Public Const SCARD_ATTR_VENDOR_NAME = (SCARD_CLASS_VENDOR_INFO Or &H100)
    Public Const SCARD_ATTR_VENDOR_IFD_TYPE = (SCARD_CLASS_VENDOR_INFO Or &H101)
    Public Const SCARD_ATTR_VENDOR_IFD_VERSION = (SCARD_CLASS_VENDOR_INFO Or &H102)
    Public Const SCARD_ATTR_VENDOR_IFD_SERIAL_NO = (SCARD_CLASS_VENDOR_INFO Or &H103)
    Public Const SCARD_ATTR_CHANNEL_ID = (SCARD_CLASS_COMMUNICATIONS Or &H110)
    Public Const SCARD_ATTR_PROTOCOL_TYPES = (SCARD_CLASS_PROTOCOL Or &H120)
    Public Const SCARD_ATTR_DEFAULT_CLK = (SCARD_CLASS_PROTOCOL Or &H121)
    Public Const SCARD_ATTR_MAX_CLK = (SCARD_CLASS_PROTOCOL Or &H122)
    Public Const SCARD_ATTR_DEFAULT_DATA_RATE = (SCARD_CLASS_PROTOCOL Or &H123)
    Public Const SCARD_ATTR_MAX_DATA_RATE = (SCARD_CLASS_PROTOCOL Or &H124)
    Public Const SCARD_ATTR_MAX_IFSD = (SCARD_CLASS_PROTOCOL Or &H125)
    Public Const SCARD_ATTR_POWER_MGMT_SUPPORT = (SCARD_CLASS_POWER_MGMT Or &H131)
    Public Const SCARD_ATTR_USER_TO_CARD_AUTH_DEVICE = (SCARD_CLASS_SECURITY Or &H140)
    Public Const SCARD_ATTR_USER_AUTH_INPUT_DEVICE = (SCARD_CLASS_SECURITY Or &H142)
    Public Const SCARD_ATTR_CHARACTERISTICS = (SCARD_CLASS_MECHANICAL Or &H150)
    Public Const SCARD_ATTR_CURRENT_PROTOCOL_TYPE = (SCARD_CLASS_IFD_PROTOCOL Or &H201)
    Public Const SCARD_ATTR_CURRENT_CLK = (SCARD_CLASS_IFD_PROTOCOL Or &H202)
    Public Const SCARD_ATTR_CURRENT_F = (SCARD_CLASS_IFD_PROTOCOL Or &H203)
    Public Const SCARD_ATTR_CURRENT_D = (SCARD_CLASS_IFD_PROTOCOL Or &H204)
    Public Const SCARD_ATTR_CURRENT_N = (SCARD_CLASS_IFD_PROTOCOL Or &H205)
    Public Const SCARD_ATTR_CURRENT_W = (SCARD_CLASS_IFD_PROTOCOL Or &H206)
    Public Const SCARD_ATTR_CURRENT_IFSC = (SCARD_CLASS_IFD_PROTOCOL Or &H207)
    Public Const SCARD_ATTR_CURRENT_IFSD = (SCARD_CLASS_IFD_PROTOCOL Or &H208)
    Public Const SCARD_ATTR_CURRENT_BWT = (SCARD_CLASS_IFD_PROTOCOL Or &H209)
    Public Const SCARD_ATTR_CURRENT_CWT = (SCARD_CLASS_IFD_PROTOCOL Or &H20A)
    Public Const SCARD_ATTR_CURRENT_EBC_ENCODING = (SCARD_CLASS_IFD_PROTOCOL Or &H20B)
    Public Const SCARD_ATTR_EXTENDED_BWT = (SCARD_CLASS_IFD_PROTOCOL Or &H20C)
    Public Const SCARD_ATTR_ICC_PRESENCE = (SCARD_CLASS_ICC_STATE Or &H300)
    Public Const SCARD_ATTR_ICC_INTERFACE_STATUS = (SCARD_CLASS_ICC_STATE Or &H301)
    Public Const SCARD_ATTR_CURRENT_IO_STATE = (SCARD_CLASS_ICC_STATE Or &H302)
    Public Const SCARD_ATTR_ATR_STRING = (SCARD_CLASS_ICC_STATE Or &H303)
    Public Const SCARD_ATTR_ICC_TYPE_PER_ATR = (SCARD_CLASS_ICC_STATE Or &H304)
    Public Const SCARD_ATTR_ESC_RESET = (SCARD_CLASS_VENDOR_DEFINED Or &HA000)
    Public Const SCARD_ATTR_ESC_CANCEL = (SCARD_CLASS_VENDOR_DEFINED Or &HA003)
    Public Const SCARD_ATTR_ESC_AUTHREQUEST = (SCARD_CLASS_VENDOR_DEFINED Or &HA005)
    Public Const SCARD_ATTR_MAXINPUT = (SCARD_CLASS_VENDOR_DEFINED Or &HA007)

    ''' <summary>
    ''' SYSTEM is &amp;H7FFF0000, so DEVICE_UNIT is &amp;H7FFF0001; the class stays below
    ''' &amp;H80000000, so these ids remain positive as VB Integers.
    ''' </summary>
    Public Const SCARD_ATTR_DEVICE_UNIT = (SCARD_CLASS_SYSTEM Or &H1)
    Public Const SCARD_ATTR_DEVICE_IN_USE = (SCARD_CLASS_SYSTEM Or &H2)
    Public Const SCARD_ATTR_DEVICE_FRIENDLY_NAME_A = (SCARD_CLASS_SYSTEM Or &H3)
    Public Const SCARD_ATTR_DEVICE_SYSTEM_NAME_A = (SCARD_CLASS_SYSTEM Or &H4)
    Public Const SCARD_ATTR_DEVICE_FRIENDLY_NAME_W = (SCARD_CLASS_SYSTEM Or &H5)
    Public Const SCARD_ATTR_DEVICE_SYSTEM_NAME_W = (SCARD_CLASS_SYSTEM Or &H6)
    Public Const SCARD_ATTR_SUPRESS_T1_IFS_REQUEST = (SCARD_CLASS_SYSTEM Or &H7)
    
    ''' <summary>
    ''' Reader state flags are bits, combined with Or and tested with And, e.g. (dwEventState And
    ''' SCARD_STATE_PRESENT) &lt;&gt; 0; UNAWARE is 0, so it can only be tested with =.
    ''' </summary>
    Public Const SCARD_STATE_UNAWARE = &H0
    Public Const SCARD_STATE_IGNORE = &H1
    Public Const SCARD_STATE_CHANGED = &H2
    Public Const SCARD_STATE_UNKNOWN = &H4
    Public Const SCARD_STATE_UNAVAILABLE = &H8
    Public Const SCARD_STATE_EMPTY = &H10
    Public Const SCARD_STATE_PRESENT = &H20
    Public Const SCARD_STATE_ATRMATCH = &H40
    Public Const SCARD_STATE_EXCLUSIVE = &H80
    Public Const SCARD_STATE_INUSE = &H100
    Public Const SCARD_STATE_MUTE = &H200
    Public Const SCARD_STATE_UNPOWERED = &H400


    Public Const SC_DLG_MINIMAL_UI = &H1
    Public Const SC_DLG_NO_UI = &H2
    Public Const SC_DLG_FORCE_UI = &H4
    Public Const SCERR_NOCARDNAME = &H4000
    ''' <summary>
    ''' &amp;HFFFF8000 is an Integer literal, so its value is −32768, whose 32-bit pattern is the
    ''' same as the unsigned hex shown.
    ''' </summary>
    Public Const SCERR_NOGUIDS = &HFFFF8000

    Public Const lngNull As Long = 0&
    '/*API declarations and constants*/
    Public Enum EFORMAT_MESSAGE
        ''' <summary>
        ''' Flags for FormatMessageA; the source and behaviour bits are distinct and combine with
        ''' Or, e.g. FROM_SYSTEM Or IGNORE_INSERTS = &amp;H1200.
        ''' </summary>
        FORMAT_MESSAGE_NONE = 0
        FORMAT_MESSAGE_ALLOCATE_BUFFER = &H100
        FORMAT_MESSAGE_IGNORE_INSERTS = &H200
        FORMAT_MESSAGE_FROM_STRING = &H400
        FORMAT_MESSAGE_FROM_HMODULE = &H800
        FORMAT_MESSAGE_FROM_SYSTEM = &H1000
        FORMAT_MESSAGE_ARGUMENT_ARRAY = &H2000
        ''' <summary>
        ''' MAX_WIDTH_MASK covers the low byte, where a line-width number sits rather than a flag
        ''' bit; it shares no bits with the other members.
        ''' </summary>
        FORMAT_MESSAGE_MAX_WIDTH_MASK = &HFF
    End Enum

    ''' <summary>
    ''' Splits a NUL-separated multi-string into a String array, returned as Object since no return
    ''' type is declared, and writes the number of entries into intReaderCount. Each entry must end
    ''' with its own NUL: parsing stops at the first empty entry or when no NUL remains, so a
    ''' trailing double NUL ends the list. If the input is empty or starts with NUL, the array is
    ''' never allocated, Nothing is returned and the count is 0.
    ''' </summary>
    Public Function ParseMultistring(ByRef strMultistring As String, ByRef intReaderCount As Integer)
    Dim strReaderName As String 
    Dim strTempString As String 
    Dim arrMySmartCardReaders() As String
    Dim lngFound As Long

    strReaderName = "" 
    ' Works on a copy so the ByRef caller string keeps its value while the copy is cut down on
    ' each pass.
    strTempString = strMultistring
    ' The count doubles as the next array index and ends as the number of names stored.
    intReaderCount = 0
    ' // Parse the multi-string into an array of strings....

    lngFound = InStr(strTempString, vbNullChar)
    ' A position of 1 means the remaining text starts with NUL, an empty entry such as the second
    ' NUL of the terminator; 0 means no NUL is left. Both end the loop.
    Do While lngFound > 1
        ' Grows the array by one slot for each name while keeping the earlier names.
        ReDim Preserve arrMySmartCardReaders(0 To intReaderCount)
        strReaderName = Left(strTempString, lngFound - 1)
        arrMySmartCardReaders(intReaderCount) = strReaderName

        ' Keeps the text after the NUL: (Len − (lngFound + 1)) + 1 equals Len − lngFound. Tracing
        ' "AB"+NUL+"C"+NUL+NUL (length 6): NUL at 3 gives "AB" and keeps 3 chars; NUL at 2 gives
        ' "C" and keeps the lone NUL; NUL at 1 stops with a count of 2.
        strTempString = Right(strTempString, (Len(strTempString) - (lngFound + 1)) + 1)
        lngFound = InStr(strTempString, vbNullChar)
        intReaderCount = intReaderCount + 1
    Loop

    ParseMultistring = arrMySmartCardReaders
    End Function



    ''' <summary>
    ''' Opens a context with one of the SCARD_SCOPE_ values; the handle arrives through phContext
    ''' and is what the listing, locating and connect calls and CasReleaseContext take. The reserved
    ''' arguments are Integers, so 0 stands for a null pointer.
    ''' </summary>
    Public Declare Function CasEstablishContext Lib "casmcard.dll" (ByVal dwScope As Integer, ByVal pvReserved1 As Integer, _
        ByVal pvReserved2 As Integer, ByRef phContext As Integer) As Integer


    Public Declare Function CasReleaseContext Lib "casmcard.dll" (ByVal hContext As Integer) As Integer


    Public Declare Function CasFreeMemory Lib "casmcard.dll" (ByVal hContext As Integer, ByVal pvMem As Integer) As Integer


    Public Declare Function CasCancel Lib "casmcard.dll" (ByVal hContext As Integer) As Integer


    ''' <summary>
    ''' Re-establishes an existing card handle; dwShareMode, dwPreferredProtocols and
    ''' dwInitialization take the SCARD_SHARE_, SCARD_PROTOCOL_ and disposition constants, and the
    ''' protocol chosen is written to pdwActiveProtocol.
    ''' </summary>
    Public Declare Function CasReconnect Lib "casmcard.dll" (ByVal hCard As Integer, ByVal dwShareMode As Integer, ByVal dwPreferredProtocols As Integer, _
            ByVal dwInitialization As Integer, ByRef pdwActiveProtocol As Integer) As Integer


    Public Declare Function CasDisconnect Lib "casmcard.dll" (ByVal hCard As Integer, ByVal dwDisposition As Integer) As Integer


    ''' <summary>
    ''' Begin and end bracket a run of commands on one card handle, so each CasBeginTransaction is
    ''' matched by a CasEndTransaction, whose dwDisposition takes a SCARD_LEAVE_CARD-style value.
    ''' </summary>
    Public Declare Function CasBeginTransaction Lib "casmcard.dll" (ByVal hCard As Integer) As Integer


    Public Declare Function CasEndTransaction Lib "casmcard.dll" (ByVal hCard As Integer, ByVal dwDisposition As Integer) As Integer


    ''' <summary>
    ''' Both buffers are ByRef Byte, so passing the first element of a byte array gives the native
    ''' code the array's start. cbSendLength goes by value, while pcbRecvLength is in-out: the
    ''' receive array's capacity before the call and the bytes returned after it. pioSendPci
    ''' describes the protocol in use.
    ''' </summary>
    Public Declare Function CasTransmit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef pioSendPci As SCARD_IO_REQUEST, _
            ByRef pbSendBuffer As Byte, ByVal cbSendLength As Integer, ByRef pioRecvPci As SCARD_IO_REQUEST, _
            ByRef pbRecvBuffer As Byte, ByRef pcbRecvLength As Integer) As Integer


    ''' <summary>
    ''' Sends a control code such as the IOCTL_SMARTCARD_ values to the reader; input size and
    ''' output capacity go by value, and the count actually produced comes back through
    ''' pcbBytesReturned.
    ''' </summary>
    Public Declare Function CasControl Lib "casmcard.dll" (ByVal hCard As Integer, ByVal dwControlCode As Integer, _
            ByRef pvInBuffer As Byte, ByVal cbInBufferSize As Integer, ByRef pvOutBuffer As Byte, _
            ByVal cbOutBufferSize As Integer, ByRef pcbBytesReturned As Integer) As Integer


    ''' <summary>
    ''' Reads the attribute named by a SCARD_ATTR_ id into the byte buffer, with pcbAttrLen carrying
    ''' the capacity in and the length out; CasSetAttrib below takes its length by value because
    ''' nothing comes back.
    ''' </summary>
    Public Declare Function CasGetAttrib Lib "casmcard.dll" (ByVal hCard As Integer, ByVal dwAttrId As Integer, _
            ByRef pbAttr As Byte, ByRef pcbAttrLen As Integer) As Integer


    Public Declare Function CasSetAttrib Lib "casmcard.dll" (ByVal hCard As Integer, ByVal dwAttrId As Integer, _
            ByRef pbAttr As Byte, ByVal cbAttrLen As Integer) As Integer

    ''' <summary>
    ''' Group names come back NUL-separated in mszGroups, the same multi-string form
    ''' ParseMultistring splits.
    ''' </summary>
    Public Declare Function CasListReaderGroupsA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal mszGroups As String, ByRef pcchGroups As Integer ) As Integer
    '  pcchGroups: buffer empty -> return required buffer size (including terminating NUL(s))
    '  mszGroups: 
    '  Points to a character string that indicates the application supported reader groups. 
    '  This parameter is optional and, if present, allows applications to only retrieve a subset of the supported groups.


    Public Declare Function CasListReadersA Lib "casmcard.dll" (ByVal SCARDCONTEXT As Integer, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal mszGroups As String, ByVal mszReaders As String, ByRef pcchReaders As Integer ) As Integer
    '  pcchGroups: buffer empty -> return required buffer size (including terminating NUL(s))
    '  mszGroups: 
    '  Points to a character string that indicates the application supported reader groups. 

    Public Declare Function CasListCardsA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByRef pbAtr As Byte, ByRef rgguidInterfaces As Guid, ByVal cguidInterfaceCount As Integer, _
        ByVal mszCards As String, ByRef pcchCards As Integer ) As Integer

    ''' <summary>
    ''' Second binding to the same CasListCardsA export: pbAtr and rgguidInterfaces become plain
    ''' Integers, so 0 can be passed as a null pointer to list cards without filtering by
    ''' answer-to-reset or interface, which the ByRef Byte and ByRef Guid form above cannot express.
    ''' </summary>
    Public Declare Function CasListCardsA2 Lib "casmcard.dll" Alias "CasListCardsA" (ByVal hContext As Integer, _
        ByVal pbAtr As Integer, ByVal rgguidInterfaces As Integer, ByVal cguidInterfaceCount As Integer, _
        ByVal mszCards As String, ByRef pcchCards As Integer ) As Integer

    ''' <summary>
    ''' Third binding to the same export, taking the result buffer as ByRef Byte: pass the first
    ''' element of a byte array to receive the raw multi-string bytes instead of a String, with
    ''' pcchCards for its size.
    ''' </summary>
    Public Declare Function CasListCardsA3 Lib "casmcard.dll" Alias "CasListCardsA" (ByVal hContext As Integer, _
        ByVal pbAtr As Integer, ByVal rgguidInterfaces As Integer, ByVal cguidInterfaceCount As Integer, _
        ByRef mszCards As Byte, ByRef pcchCards As Integer ) As Integer


    ''' <summary>
    ''' Interface GUIDs for a named card are written starting at pguidInterfaces, so pass the first
    ''' element of a Guid array; pcguidInterfaces carries the count in and out.
    ''' </summary>
    Public Declare Function CasListInterfacesA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szCard As String, ByRef pguidInterfaces As Guid, ByRef pcguidInterfaces As Integer) As Integer


    Public Declare Function CasGetProviderIdA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szCard As String, ByRef pguidProviderId As Guid ) As Integer


    ''' <summary>
    ''' Looks up a provider name by card name and one of the SCARD_PROVIDER_ ids; szProvider
    ''' receives the text and pcchProvider its size.
    ''' </summary>
    Public Declare Function CasGetCardTypeProviderNameA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szCardName As String, ByVal dwProviderId As Integer, ByVal szProvider As String, _
        ByRef pcchProvider As Integer ) As Integer


    ''' <summary>
    ''' Introduce and forget calls come in pairs for reader groups, readers and card types, each
    ''' taking the context and names as ANSI strings, because a Declare with no charset keyword
    ''' marshals String as ANSI.
    ''' </summary>
    Public Declare Function CasIntroduceReaderGroupA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szGroupName As String ) As Integer


    Public Declare Function CasForgetReaderGroupA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szGroupName As String) As Integer


    Public Declare Function CasIntroduceReaderA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szReadeName As String, ByVal szDeviceName As String) As Integer


    Public Declare Function CasForgetReaderA Lib "casmcard.dll" ( ByVal hContext As Integer, _
        ByVal szReaderName As String ) As Integer


    ''' <summary>
    ''' Add and remove take the same reader-name and group-name pair, in that order.
    ''' </summary>
    Public Declare Function CasAddReaderToGroupA Lib "casmcard.dll"  (ByVal hContext As Integer, _
        ByVal szReaderName As String, ByVal szGroupName As String) As Integer


    Public Declare Function CasRemoveReaderFromGroupA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szReaderName As String, ByVal szGroupName As String ) As Integer


    ''' <summary>
    ''' Registers a card type: pguidInterfaces can be the first of dwInterfaceCount GUIDs, and the
    ''' answer-to-reset and its mask are passed as Strings whose byte length is cbAtrLen.
    ''' </summary>
    Public Declare Function CasIntroduceCardTypeA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szCardName As String, ByRef pguidPrimaryProvider As Guid, ByRef pguidInterfaces As Guid, _
        ByVal dwInterfaceCount As Integer, ByVal pbAtr As String, _
        ByVal pbAtrMask As String, ByVal cbAtrLen As Integer ) As Integer


    Public Declare Function CasSetCardTypeProviderNameA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szCardName As String, ByVal dwProviderId As Integer, _
        ByVal szProvider As String) As Integer


    Public Declare Function CasForgetCardTypeA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal szCardName As String) As Integer

    ''' <summary>
    ''' rgReaderStates is ByRef, so pass the first element of a SCARD_READERSTATEA array holding
    ''' cReaders entries, each initialised beforehand.
    ''' </summary>
    Public Declare Function CasLocateCardsA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal mszCards As String, ByRef rgReaderStates As SCARD_READERSTATEA, ByVal cReaders As Integer ) As Integer


    ''' <summary>
    ''' Waits up to dwTimeout for a reader in the array to differ from its dwCurrentState, then
    ''' fills dwEventState; the same array rules as CasLocateCardsA apply.
    ''' </summary>
    Public Declare Function CasGetStatusChangeA Lib "casmcard.dll" (ByVal hContext As Integer, _
        ByVal dwTimeout As Integer, ByRef rgReaderStates As SCARD_READERSTATEA, ByVal cReaders As Integer ) As Integer


    ''' <summary>
    ''' Connects to a reader by name; the handle written to phCard is the hCard every later
    ''' transfer, attribute, transaction and memory routine takes, and pdwActiveProtocol reports
    ''' which SCARD_PROTOCOL_ value was chosen.
    ''' </summary>
    Public Declare Function CasConnectA Lib "casmcard.dll" (ByVal hContext As Integer, ByVal szReader As String, _
            ByVal dwShareMode As Integer, ByVal dwPreferredProtocols As Integer, ByRef phCard As Integer, _
            ByRef pdwActiveProtocol As Integer) As Integer


    ''' <summary>
    ''' Returns reader names, an ordinal card state from SCARD_UNKNOWN to SCARD_SPECIFIC, the
    ''' protocol and the answer-to-reset; both length arguments are in-out, a capacity before the
    ''' call and a size after it.
    ''' </summary>
    Public Declare Function CasStatusA Lib "casmcard.dll" ( ByVal hCard As Integer, ByVal mszReaderNames As String, _
        ByRef pcchReaderLen As Integer, ByRef pdwState As Integer, ByRef pdwProtocol As Integer, _
        ByRef pbAtr As Byte, ByRef pcbAtrLen As Integer ) As Integer
    'pccchPLen 1st return required buffer size
    
    Public Declare Function SLE4432_Read_Main_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer ) As Integer

    ''' <summary>
    ''' Memory routines share one pattern: reads take the length ByRef so the native side can report
    ''' how many bytes it filled, while writes take it by value. StartAddr is the card offset, and
    ''' the buffer is the first element of a byte array at least that long. Variants with and
    ''' without an A suffix have identical signatures here.
    ''' </summary>
    Public Declare Function SLE4432_Update_Main_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer ) As Integer

    Public Declare Function SLE4432_Update_Main_MemoryA Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer ) As Integer

    ''' <summary>
    ''' No length or address is passed, so the receive array must already be as large as whatever
    ''' the native routine writes.
    ''' </summary>
    Public Declare Function SLE4432_Read_Protection_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef RecvBuffer As Byte ) As Integer

    Public Declare Function SLE4432_Write_Protection_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer ) As Integer

    Public Declare Function SLE4442_Read_Main_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer ) As Integer

    Public Declare Function SLE4442_Update_Main_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer ) As Integer

    Public Declare Function SLE4442_Update_Main_MemoryA Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer ) As Integer

    Public Declare Function SLE4442_Read_Protection_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef RecvBuffer As Byte ) As Integer

    Public Declare Function SLE4442_Write_Protection_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer ) As Integer

    Public Declare Function SLE4442_Read_Security_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef RecvBuffer As Byte ) As Integer

    Public Declare Function SLE4442_Update_Security_Memory Lib "casmcard.dll" (ByVal hCard As Integer, _
    		ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    ''' <summary>
    ''' The verification code goes as three separate bytes by value, not as a buffer, and the
    ''' Integer return is the only result.
    ''' </summary>
    Public Declare Function SLE4442_Compare_Verification_Data Lib "casmcard.dll" (ByVal hCard As Integer, ByVal PSC1 As Byte, _
            ByVal PSC2 As Byte, ByVal PSC3 As Byte) As Integer

    ''' <summary>
    ''' The with- and without-protect-bit write variants share one signature; only the export name
    ''' differs.
    ''' </summary>
    Public Declare Function SLE4418_Write_Data_With_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4418_Write_Data_With_Protect_BitA Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4418_Write_Data_Without_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4418_Write_Data_Without_Protect_BitA Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4418_Write_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    ''' <summary>
    ''' Fills two parallel arrays, data into RecvBuffer and protect bits into ProtectBuffer, with
    ''' RecvBufferLength in-out as for the other reads.
    ''' </summary>
    Public Declare Function SLE4418_Read_Data_With_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByRef ProtectBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    Public Declare Function SLE4418_Read_Data_Without_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    Public Declare Function SLE4428_Write_Data_With_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4428_Write_Data_With_Protect_BitA Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4428_Write_Data_Without_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4428_Write_Data_Without_Protect_BitA Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4428_Write_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4428_Read_Data_With_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByRef ProtectBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    Public Declare Function SLE4428_Read_Data_Without_Protect_Bit Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    ''' <summary>
    ''' Here the code is two bytes, against three for the comparable routine above.
    ''' </summary>
    Public Declare Function SLE4428_PSC_Verification Lib "casmcard.dll" (ByVal hCard As Integer, ByVal PSC1 As Byte, ByVal PSC2 As Byte) As Integer

    Public Declare Function SLE4404_Read_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    Public Declare Function SLE4404_Read_User_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    ''' <summary>
    ''' User and memory codes differ in width, two and four bytes, each passed by value in order.
    ''' </summary>
    Public Declare Function SLE4404_Compare_User_Code Lib "casmcard.dll" (ByVal hCard As Integer, ByVal Code1 As Byte, ByVal Code2 As Byte) As Integer

    Public Declare Function SLE4404_Compare_Memory_Code Lib "casmcard.dll" (ByVal hCard As Integer, ByVal Code1 As Byte, ByVal Code2 As Byte, ByVal Code3 As Byte, ByVal Code4 As Byte) As Integer

    Public Declare Function SLE4404_Write_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    ''' <summary>
    ''' Erase works from a start address and length alone, with no buffer.
    ''' </summary>
    Public Declare Function SLE4404_Erase_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByVal StartAddr As Integer, ByVal EraseLength As Integer) As Integer

    Public Declare Function SLE4404_Write_MemoryA Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4404_Write_User_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4404_Write_User_MemoryA Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    ''' <summary>
    ''' Enter and exit take only the card handle and carry no data.
    ''' </summary>
    Public Declare Function SLE4404_Enter_Test_Mode Lib "casmcard.dll" (ByVal hCard As Integer) As Integer

    Public Declare Function SLE4404_Exit_Test_Mode Lib "casmcard.dll" (ByVal hCard As Integer) As Integer

    Public Declare Function SLE4404_Blow_Fuse Lib "casmcard.dll" (ByVal hCard As Integer) As Integer

    Public Declare Function SLE4406_Read_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    Public Declare Function SLE4406_Write_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4406_Read_Counter_Stages Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte) As Integer

    ''' <summary>
    ''' Counter stage writes take the stage number and its data as single bytes; reload takes one
    ''' bit-address byte.
    ''' </summary>
    Public Declare Function SLE4406_Write_Counter_Stage Lib "casmcard.dll" (ByVal hCard As Integer, ByVal Stage As Byte, ByVal Data As Byte) As Integer

    Public Declare Function SLE4406_Reload Lib "casmcard.dll" (ByVal hCard As Integer, ByVal BitAddr As Byte) As Integer

    Public Declare Function SLE4436_Read_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    Public Declare Function SLE4436_Write_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE4436_Read_Counter_Stages Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte) As Integer

    Public Declare Function SLE4436_Write_Counter_Stage Lib "casmcard.dll" (ByVal hCard As Integer, ByVal Stage As Byte, ByVal Data As Byte) As Integer

    Public Declare Function SLE4436_Reload Lib "casmcard.dll" (ByVal hCard As Integer, ByVal BitAddr As Byte) As Integer

    Public Declare Function SLE4436_Verify_Transport_Code Lib "casmcard.dll" (ByVal hCard As Integer, ByVal Code1 As Byte, ByVal Code2 As Byte, ByVal Code3 As Byte) As Integer

    ''' <summary>
    ''' ReturnCode and Code are ByRef bytes the native side can read or fill in place, Code possibly
    ''' as the start of a byte array, while Key and ClockPulse go by value.
    ''' </summary>
    Public Declare Function SLE4436_Authentication Lib "casmcard.dll" (ByVal hCard As Integer, ByRef ReturnCode As Byte, ByVal Key As Byte, ByVal ClockPulse As Byte, ByRef Code As Byte) As Integer

    Public Declare Function SLE5536_Read_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef RecvBuffer As Byte, ByVal StartAddr As Integer, ByRef RecvBufferLength As Integer) As Integer

    Public Declare Function SLE5536_Write_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte, ByVal StartAddr As Integer, ByVal SendBufferLength As Integer) As Integer

    Public Declare Function SLE5536_Read_Counter_Stages Lib "casmcard.dll" (ByVal hCard As Integer, ByRef SendBuffer As Byte) As Integer

    Public Declare Function SLE5536_Write_Counter_Stage Lib "casmcard.dll" (ByVal hCard As Integer, ByVal Stage As Byte, ByVal Data As Byte) As Integer

    Public Declare Function SLE5536_Reload Lib "casmcard.dll" (ByVal hCard As Integer, ByVal BitAddr As Byte) As Integer

    Public Declare Function SLE5536_Verify_Transport_Code Lib "casmcard.dll" (ByVal hCard As Integer, ByVal Code1 As Byte, ByVal Code2 As Byte, ByVal Code3 As Byte) As Integer

    Public Declare Function SLE5536_Authentication Lib "casmcard.dll" (ByVal hCard As Integer, ByRef ReturnCode As Byte, ByVal Key As Byte, ByVal ClockPulse As Byte, ByRef Code As Byte) As Integer

    ''' <summary>
    ''' Reaches the card through a read command byte and a StartAddr whose width in bytes is given
    ''' by AddrByteNum; RecvBufferLength is in-out like the other reads.
    ''' </summary>
    Public Declare Function I2C_Read_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByVal ReadCommand As Byte, ByVal StartAddr As Integer, ByRef RecvBuffer As Byte, ByRef RecvBufferLength As Integer, ByVal Dummy As Byte, ByVal AddrByteNum As Byte) As Integer

    ''' <summary>
    ''' Write counterpart using the same command and address scheme with a by-value length.
    ''' </summary>
    Public Declare Function I2C_Write_Memory Lib "casmcard.dll" (ByVal hCard As Integer, ByVal WriteCommand As Byte, ByVal StartAddr As Integer, ByRef SendBuffer As Byte, ByVal SendBufferLength As Integer, ByVal AddrByteNum As Byte) As Integer

    ''' <summary>
    ''' SetMode and ClearMode take only the handle and carry no data.
    ''' </summary>
    Public Declare Function I2C_SetMode Lib "casmcard.dll" (ByVal hCard As Integer) As Integer

    Public Declare Function I2C_ClearMode Lib "casmcard.dll" (ByVal hCard As Integer) As Integer

    ' // Definition taken from winscard.h for SCARD_IO_HEADER - for those wanting to add extensions 
    ' // to this app. for PCSC - this id defined in winscard.h 
    Public Structure SCARD_T0_Command
        ''' <summary>
        ''' Five-byte command header in ISO 7816 order: class, instruction, two parameter bytes,
        ''' then P3.
        ''' </summary>
        Dim bCla As Byte
        Dim bIns As Byte
        Dim bP1 As Byte
        Dim bP2 As Byte
        Dim bP3 As Byte
    End Structure


    ''' <summary>
    ''' Protocol header first, then the two status bytes, then the command header, following the
    ''' field order of the native T=0 request.
    ''' </summary>
    Public Structure SCARD_T0_REQUEST
        Dim ioRequest As SCARD_IO_REQUEST
        Dim bSw1 As Byte
        Dim bSw2 As Byte
        Dim CmdBytes As SCARD_T0_Command
    End Structure

    ''' <summary>
    ''' For T=1 the request consists of the protocol header alone.
    ''' </summary>
    Public Structure SCARD_T1_REQUEST
        Dim ioRequest As SCARD_IO_REQUEST
    End Structure


    ''' <summary>
    ''' Binds the kernel32 ANSI export with lpBuffer as a String; dwFlags takes EFORMAT_MESSAGE
    ''' values, and lpSources and Arguments are Integers, so 0 stands for a null pointer when the
    ''' system message table is the source.
    ''' </summary>
    Public Declare Function FormatMessageA Lib "kernel32" (ByVal dwFlags As Integer, ByVal lpSources As Integer, ByVal dwMessageId As Integer, _
        ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer, ByVal Arguments As Integer) As Integer

End Module
