Option Strict On
Option Explicit On

''' <summary>
''' Shared constants. Text resource numbers are grouped in blocks by offset: enums from 1000,
''' constants from 1100, help at 1150 and short info from 1200. A new number must stay inside its
''' own block.
''' </summary>
Public Module globalConsts
    Public Const APPL_NAME As String = "SAPKalOL"
    Public Const APPL_EXE_NAME As String = "SyncCl.exe"

    ''' <summary>
    ''' Several of these section names are also matched as value names in GetSAPSetting, which picks
    ''' its default from them when the key is missing. Renaming one changes that default.
    ''' </summary>
    Public Const REG_INISECTION As String = "General"
    ''' <summary>
    ''' the registry ini section for common user settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Const REG_USER As String = "User"

    ''' <summary>
    ''' the registry ini section for the SAP server settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Const REG_PROFILE As String = "Profile"
    ''' <summary>
    ''' the registry ini section for the setting of the common file store and
    ''' the setting of the Cloud service to be used 
    ''' </summary>
    ''' <remarks></remarks>
    Public Const REG_FILE As String = "File Store"
    ''' <summary>
    ''' the registry ini section for the setting to retrieve appointments from the past
    ''' </summary>
    ''' <remarks></remarks>
    Public Const REG_HISTORY As String = "History Store"
    ''' <summary>
    ''' the registry ini section for simulation settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Const REG_SIMULATION As String = "Simulation"
    ''' <summary>
    ''' Sync of recurrent online appointments (default = false)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const REG_ONLINERECURR As String = "Online Sync of Recrurrent Appt"

    ''' <summary>
    ''' starting value for CAL_APPOINTMENT ID if such an appointment
    ''' shall be added from Outlook, Exchange, Google or ICS file service
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DEFAULT_NEW_APPT_ID As String = "0"
    Public Const NO_UPDATE_OF_THIS_FIELD As String = "no update of this field"

    ''' <summary>
    ''' this constant defines the maximum levels the Folder to be searched for,
    ''' if no folder is found so far.
    ''' A default value of 2 means that one folder tree level under the
    ''' user specified folder is accepted. Setting this to 1 means that only
    ''' the user specifed directory is accepted. Settings higher than 2
    ''' may consume a lot of computing time.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const FOLDER_SEARCH_MAX_LEVEL As Integer = 2


    ''' <summary>
    ''' Members start at 1, so a DateFormat variable left at its default value 0 matches no member.
    ''' </summary>
    Public Enum DateFormat
        ''' <summary>
        ''' use ISO Date format - locale independent (never must be modified)
        ''' </summary>
        ''' <remarks></remarks>
        dateFormatISO = 1
        ''' <summary>
        ''' use ISO UTC format with trailing 'Z'
        ''' </summary>
        ''' <remarks></remarks>
        dateFormatISOUTC = 2
        ''' <summary>
        ''' use local String Format with time fraction reduced to seconds
        ''' </summary>
        ''' <remarks></remarks>
        dateFormatStr = 3
        ''' <summary>
        ''' use VB Date data type (IMPORTANT: do not use - due to low performance)
        ''' </summary>
        ''' <remarks></remarks>
        dateFormatVB = 4
    End Enum

    ''' <summary>
    ''' As a Const, the date representation is fixed at compile time for every user of this module.
    ''' </summary>
    Public Const DATE_FORMAT As DateFormat = DateFormat.dateFormatStr

    ''' <summary>
    ''' defines the common method to return the start time of appointments
    ''' if this flag is set to true, the common method will have to adjust
    ''' the time stamp based on the time zone difference between the appointment
    ''' time zone and the system time zone
    ''' </summary>
    ''' <remarks></remarks>
    Public Const USE_UTC As Boolean = False

    ''' <summary>
    ''' standard default date
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DEFAULT_DATE As Date = #1/1/1900#

    ''' <summary>
    ''' These numbers lie outside the 1000 to 1299 blocks used by the offsets below.
    ''' </summary>
    Public Const TXT_SYNC_APP_NAME As Integer = 4100
    Public Const TXT_R3_FREEDAY As Integer = 4140
    Public Const TXT_R3_HOLIDAY As Integer = 4141

    ' Text offset for enums 
    ' enumerations are typed in modClasses.bas
    ' 99 enum types are possible
    Public Const TXT_OFFS_ENUM As Integer = 1000

    ''' <summary>
    ''' Each enum type gets a block of 10 numbers. For example, TXT_ENUM_APPT_COMPARE is 1070,
    ''' leaving 1071 to 1079 for its values. New blocks must end below 1100, where TXT_OFFS_CONST
    ''' starts.
    ''' </summary>
    Public Const TXT_ENUM_ACTION_STATUS As Integer = TXT_OFFS_ENUM
    Public Const TXT_ENUM_CALENDAR_TYPE As Integer = TXT_OFFS_ENUM + 10
    Public Const TXT_ENUM_CONFLICT As Integer = TXT_OFFS_ENUM + 20
    Public Const TXT_ENUM_TO_DO As Integer = TXT_OFFS_ENUM + 30
    Public Const TXT_ENUM_DIRECTION As Integer = TXT_OFFS_ENUM + 40
    Public Const TXT_ENUM_CHNG_MODE As Integer = TXT_OFFS_ENUM + 50
    Public Const TXT_ENUM_CHNG_STATUS As Integer = TXT_OFFS_ENUM + 60
    Public Const TXT_ENUM_APPT_COMPARE As Integer = TXT_OFFS_ENUM + 70
    ' leave space for more enumerations

    '
    ' Text offset for constants which cannot be typed in the enumeration
    ' 
    Private Const TXT_OFFS_CONST As Short = 1100
    ' no more than 99 constants are possible

    '
    ' Text offset for short info and longer messages to be displayed within the Core Module
    '
    Public Const HELP_FILE_NAME As Integer = 1150


    '
    ' entry and field names returned in the Unique Property Array (UP)
    '
    Public Const UP_SISTER_KEY As String = "SisterKey"
    ''' <summary>
    ''' UP_Owner and UP_CATEGORIES have no TXT_UP_ text number below. Only the entries listed there
    ''' have one.
    ''' </summary>
    Public Const UP_ALL_DAY_EVENT As String = "AllDayEvent"
    Public Const UP_APPT_TYPE As String = "AppointmentType"
    Public Const UP_APPT_TYPE_KEY As String = "AppointmentTypeKey"
    Public Const UP_TYPE_SPEC_DATA As String = "TypeSpecificData"
    Public Const UP_Owner As String = "Owner"
    Public Const UP_READ_ONLY As String = "ReadOnly"
    Public Const UP_CATEGORIES As String = "Categories"


    '
    ' profile constants to read and parse the profile information
    '
    Public Const PROF_VALUE_SEP As Char = "="c
    ''' <summary>
    ''' A profile is a list of name=value pairs joined by ';', for example System=X;Client=100.
    ''' </summary>
    Public Const PROF_ITEM_SEP As Char = ";"c
    Public Const PROF_SYSTEM As String = "System"
    Public Const PROF_GROUP As String = "Group"
    Public Const PROF_SYSTEM_NUMBER As String = "SystemNumber"
    Public Const PROF_APPLCATION_SERVER As String = "ApplicationServer"
    Public Const PROF_CLIENT As String = "Client"
    Public Const PROF_USER As String = "User"
    Public Const PROF_PASSWORD As String = "Password"
    Public Const PROF_LANGUAGE As String = "Language"
    Public Const PROF_PROFILE As String = "Profile"
    Public Const PROF_INFO_STORE As String = "InfoStore"

    '
    ' text resource numbers
    '
    ' Text offset for unique Property Array Entries

    Public Const TXT_UP_SISTER_KEY As Integer = TXT_OFFS_CONST
    ''' <summary>
    ''' Uses numbers 1100 to 1104. 1105 to 1109 stay free before the appointment class texts at
    ''' 1110.
    ''' </summary>
    Public Const TXT_UP_ALL_DAY_EVENT As Integer = TXT_OFFS_CONST + 1
    Public Const TXT_UP_APPT_TYPE As Integer = TXT_OFFS_CONST + 2
    Public Const TXT_UP_TYPE_SPEC_DATA As Integer = TXT_OFFS_CONST + 3
    Public Const TXT_UP_READ_ONLY As Integer = TXT_OFFS_CONST + 4
    ' keep reserved area between 

    '
    ' enumerations (mostly defined as strings to be easy to compare
    ' with input data and input values
    '
    Public Const APPT_CLASS_PUBLIC As String = "PUBLIC"
    ''' <summary>
    ''' Class values are upper case, as are the EXPECT, ROLE and STATUS values.
    ''' </summary>
    Public Const APPT_CLASS_PRIVATE As String = "PRIVATE"
    Public Const APPT_CLASS_CONFIDENTIAL As String = "CONFIDENTIAL"

    ''' <summary>
    ''' Unlike the other value strings, the RSVP values are lower case.
    ''' </summary>
    Public Const APPT_RSVP_YES As String = "yes"
    Public Const APPT_RSVP_NO As String = "no"

    Public Const ADR_TYPE_RIGHT As String = "USER"

    ' values for the calendar attribute EXPECT
    Public Const APPT_EXPECT_FYI As String = "FYI"
    Public Const APPT_EXPECT_REQUIRE As String = "REQUIRE"
    Public Const APPT_EXPECT_REQUEST As String = "REQUEST"
    Public Const APPT_EXPECT_IMMEDIATE As String = "IMMEDIATE"

    ' values for the vCalendar attribute ROLE
    Public Const APPT_ROLE_ATTENDEE As String = "ATTENDEE"
    Public Const APPT_ROLE_ORGANIZER As String = "ORGANIZER"
    Public Const APPT_ROLE_OWNER As String = "OWNER"
    Public Const APPT_ROLE_DELEGATE As String = "DELEGATE"

    ''' <summary>
    ''' Uses numbers 1110 to 1112.
    ''' </summary>
    Public Const TXT_APPT_CLASS_PUBLIC As Integer = TXT_OFFS_CONST + 10
    Public Const TXT_APPT_CLASS_PRIVATE As Integer = TXT_OFFS_CONST + 11
    Public Const TXT_APPT_CLASS_CONFIDENTIAL As Integer = TXT_OFFS_CONST + 12


    ''' <summary>
    ''' Priorities are kept as digit strings. "1" is high, "2" normal and "3" low, while "0" means
    ''' none.
    ''' </summary>
    Public Const APPT_PRIO_NONE As String = "0"
    Public Const APPT_PRIO_HIGH As String = "1"
    Public Const APPT_PRIO_NORMAL As String = "2"
    Public Const APPT_PRIO_LOW As String = "3"
    ' following priorities cover values between 3 and 9 which should be treated as low
    Public Const APPT_PRIO_LOWER1 As String = "4"
    Public Const APPT_PRIO_LOWER2 As String = "5"
    Public Const TXT_APPT_PRIO_NONE As Integer = TXT_OFFS_CONST + 20
    Public Const TXT_APPT_PRIO_HIGH As Integer = TXT_OFFS_CONST + 21
    Public Const TXT_APPT_PRIO_NORMAL As Integer = TXT_OFFS_CONST + 22
    Public Const TXT_APPT_PRIO_LOW As Integer = TXT_OFFS_CONST + 23
    ''' <summary>
    ''' LOWER1 and LOWER2 reuse 1123, the LOW text, so priorities 3, 4 and 5 all display the same
    ''' text.
    ''' </summary>
    Public Const TXT_APPT_PRIO_LOWER1 As Integer = TXT_OFFS_CONST + 23
    Public Const TXT_APPT_PRIO_LOWER2 As Integer = TXT_OFFS_CONST + 23

    ''' <summary>
    ''' NEEDS ACTION contains a space, so it must be compared with the space included.
    ''' </summary>
    Public Const APPT_STATUS_ACCEPTED As String = "ACCEPTED"
    Public Const APPT_STATUS_NEEDS_ACTION As String = "NEEDS ACTION"
    Public Const APPT_STATUS_SENT As String = "SENT"
    Public Const APPT_STATUS_TENTATIVE As String = "TENTATIVE"
    Public Const APPT_STATUS_CONFIRMED As String = "CONFIRMED"
    Public Const APPT_STATUS_DECLINED As String = "DECLINED"
    Public Const APPT_STATUS_COMPLETED As String = "COMPLETED"
    Public Const APPT_STATUS_DELEGATED As String = "DELEGATED"
    ''' <summary>
    ''' Uses numbers 1130 to 1137.
    ''' </summary>
    Public Const TXT_APPT_STATUS_ACCEPTED As Integer = TXT_OFFS_CONST + 30
    Public Const TXT_APPT_STATUS_NEEDS_ACTION As Integer = TXT_OFFS_CONST + 31
    Public Const TXT_APPT_STATUS_SENT As Integer = TXT_OFFS_CONST + 32
    Public Const TXT_APPT_STATUS_TENTATIVE As Integer = TXT_OFFS_CONST + 33
    Public Const TXT_APPT_STATUS_CONFIRMED As Integer = TXT_OFFS_CONST + 34
    Public Const TXT_APPT_STATUS_DECLINED As Integer = TXT_OFFS_CONST + 35
    Public Const TXT_APPT_STATUS_COMPLETED As Integer = TXT_OFFS_CONST + 36
    Public Const TXT_APPT_STATUS_DELEGATED As Integer = TXT_OFFS_CONST + 37

    ''' <summary>
    ''' The blocking flag is stored as the string "1" or "0", not as a Boolean.
    ''' </summary>
    Public Const APPT_BLOCKING As String = "1"
    Public Const APPT_NON_BLOCKING As String = "0"
    Public Const TXT_APPT_BLOCKING As Integer = TXT_OFFS_CONST + 40
    ''' <summary>
    ''' With 1141, these are the highest constant text numbers so far. 1150 is taken by
    ''' HELP_FILE_NAME and 1200 starts TXT_OFFS_INFO.
    ''' </summary>
    Public Const TXT_APPT_NON_BLOCKING As Integer = TXT_OFFS_CONST + 41

    '
    ' filename extensions for xCAL objects flatfile store
    '
    Public Const FILE_PRE_HISTORY As String = "History_"
    ''' <summary>
    ''' A history file name is built as prefix, name and extension, for example
    ''' History_&lt;name&gt;.csh.
    ''' </summary>
    Public Const FILE_EXT_HISTORY As String = ".csh"


    ' Text offset for standard short info 
    Public Const TXT_OFFS_INFO As Integer = 1200

    ''' <summary>
    ''' Info texts are numbered from offset + 1, giving 1201 to 1215.
    ''' </summary>
    Public Const TXT_INFO_NO As Integer = TXT_OFFS_INFO + 1
    Public Const TXT_INFO_YES As Integer = TXT_OFFS_INFO + 2
    Public Const TXT_INFO_OK As Integer = TXT_OFFS_INFO + 3
    Public Const TXT_INFO_CALCEL As Integer = TXT_OFFS_INFO + 4
    Public Const TXT_INFO_HELP As Integer = TXT_OFFS_INFO + 5
    Public Const TXT_INFO_NO_HELP As Integer = TXT_OFFS_INFO + 6
    Public Const TXT_INFO_STOP As Integer = TXT_OFFS_INFO + 7
    Public Const TXT_INFO_NOT_IMPL As Integer = TXT_OFFS_INFO + 8
    Public Const TXT_INFO_NOT_SUPPORTED As Integer = TXT_OFFS_INFO + 9
    Public Const TXT_INFO_UNKNOWN As Integer = TXT_OFFS_INFO + 10
    Public Const TXT_INFO_INPUT_FALSE As Integer = TXT_OFFS_INFO + 11
    Public Const TXT_INFO_ACTION As Integer = TXT_OFFS_INFO + 12
    Public Const TXT_INFO_FUNCTION As Integer = TXT_OFFS_INFO + 13
    Public Const TXT_INFO_OPERATION As Integer = TXT_OFFS_INFO + 14
    Public Const TXT_INFO_PARAMETER As Integer = TXT_OFFS_INFO + 15

End Module
