' Defines the numeric command codes and small option sets that the ACCCommServer partial class
' works with, as enums nested in the class. Each command member carries its hex code as a suffix
' in its name, and several codes appear under more than one name or in more than one enum.
Imports DraraRen.clsFenlazoConstants
Imports L337Toolkit.clsIssTypeDefs
Imports AccServerCore.clsConstants
Imports DraraRen.clsFenlazoEnums

Partial Public Class ACCCommServer
    Inherits CommServerBase



#Region " Enums "

    ''' <summary>
    ''' Most members fit in one byte, and the source order does not sort them by value. Several
    ''' values are shared by more than one name: &amp;H74 has three names, &amp;HA1 has two and
    ''' &amp;HF1 has three. For a shared value, Enum.ToString or GetName returns only one of its
    ''' names, so a code turned back into a name can read as a different command.
    ''' </summary>
    Public Enum eACCcommands
        ' Commands from the server
        SET_GLOBALS_01H = &H1  'Communication
        GET_GLOBALS_02H = &H2

        ACK_05H = &H5
        MUTE_06H = &H6
        RESET_MUTE_07H = &H7
        RESET_HEARTBEAT_TIMER_08H = &H8
        FORCE_HEARTBEAT_09H = &H9
        GET_VERSION_0AH = &HA
        EASY_RETRIEVE_0BH = &HB

        'Maintenance                                                
        SET_CONTACT_INFO_11H = &H11
        SET_PROG_NAMES_12H = &H12
        SET_STA_PARAMETERS_13H = &H13
        SET_SSG_NAMES_14H = &H14
        SET_PMV_16H = &H16
        SET_CNTL_STARTTIME_OPTIONS_17H = &H17

        SET_FLOW_SENSOR_1BH = &H1B 'Sensor Programming
        SET_SENSOR_CONFIG_1CH = &H1C
        SET_SENSOR_OP_1DH = &H1D
        SET_PROG_HDR_1EH = &H1E 'ManualUser Program
        SET_PROG_STA_RT_1FH = &H1F

        SET_RESET_PROG_22H = &H22 ' Irrigation function
        SET_SEAS_ADJ_23H = &H23
        SET_STOP_DELETE_STA_24H = &H24
        DEL_DAY_EVENTS_25H = &H25

        'Controller setup and reports
        SET_SYS_EVENTS_27H = &H27
        PURGE_EVENT_LOG_28H = &H28
        SET_CUST_MAN_PROG_2AH = &H2A ' Manual User Commands

        GET_CONTACT_INFO_31H = &H31  ' Maintenance
        GET_PROG_NAMES_32H = &H32
        GET_STA_PARAMETERS_33H = &H33
        GET_SSG_PARAMETERS_34H = &H34
        GET_PMV_OP_36H = &H36
        GET_CNTL_STARTTIME_OPTIONS_37H = &H37

        GET_FLOW_SENSOR_3BH = &H3B  'Sensor Programming
        GET_SENSOR_CONFIG_3CH = &H3C
        GET_SENSOR_OP_3DH = &H3D
        GET_PROG_HDR_3EH = &H3E 'Manual User
        GET_STA_RUNTIME_3FH = &H3F

        'Controller setup and reports
        GET_SYS_EVENTS_47H = &H47
        GET_CUST_MAN_PROG_4AH = &H4A ' Manual User

        STOP_IRRIGATION_51H = &H51 ' Controller Commands
        PROG_OFF_52H = &H52
        SUSP_IRRIGATION_53H = &H53
        CANCEL_PROG_OFF_54H = &H54
        CANCEL_SUSP_55H = &H55
        START_MAN_ALL_56H = &H56 'Programmable
        SET_SYS_EVENT_MODE_57H = &H57
        SET_FCP_MODE_58H = &H58
        CLR_DISPLAY_MSGS_59H = &H59
        SET_PAUSE_5AH = &H5A 'Programmable
        CANCEL_PAUSE_5BH = &H5B
        START_MAN_SINGLE_STA_5CH = &H5C
        START_CUST_MAN_PRG_5DH = &H5D ' CustomMan

        'Reports command/response data blocks
        GET_STA_ON_72H = &H72
        GET_MODE_ALARMS_73H = &H73
        GET_STATION_EVENTLOG_74H = &H74
        ''' <summary>
        ''' This member and the next share &amp;H74 with GET_STATION_EVENTLOG_74H, so the numeric
        ''' code alone cannot tell these three apart.
        ''' </summary>
        GET_SYSTEM_EVENTLOG_74H = &H74
        GET_ALARM_EVENTLOG_74H = &H74
        GET_CURRENT_FLOW_75H = &H75
        GET_FLOW_TOTALS_7AH = &H7A
        GET_FLOW_DETAIL_7BH = &H7B
        ''' <summary>
        ''' This value and the next are above one byte: &amp;H11E is 286 and &amp;H13E is 318. Their
        ''' low bytes, &amp;H1E and &amp;H3E, equal SET_PROG_HDR_1EH and GET_PROG_HDR_3EH.
        ''' </summary>
        SET_FCP_PROGRAM = &H11E
        GET_FCP_PROGRAM = &H13E
        GET_ETSENSOR_READINGS_A1H = &HA1
        GET_SOLARSYNCSENSOR_READINGS_A1H = &HA1
        GET_ET_RAIN_ACCUM_A2H = &HA2
        GET_ET_DETAILDATA_A3H = &HA3
        CONFIGURE_ET_USAGESETTINGS_A4H = &HA4
        GET_ET_USAGESETTINGS_A5H = &HA5
        CONFIGURE_ET_SENSORALARMS_A6H = &HA6
        GET_ET_SENSORALARMS_A7H = &HA7
        RESET_ALL_ET_DATA_A8H = &HA8
        CONFIG_SOLARSYNC_SETTINGS_A9H = &HA9
        REPORT_SOLARSYNC_SETTINGS_AAH = &HAA
        REPORT_SOLARSYNC_ET_DATA_ABH = &HAB
        REPORT_ICORE_SOLARSYNC_ET_DATA_ACH = &HAC
        CONFIG_SOLARSYNC_TEST_F1H = &HF1
        ''' <summary>
        ''' This member and the next reuse &amp;HF1 from CONFIG_SOLARSYNC_TEST_F1H.
        ''' </summary>
        LOAD_ET_DETAIL_DATA_F1H = &HF1
        LOAD_ET_RAIN_ACCUM_DATA_F1H = &HF1

        ''' <summary>
        ''' These five values repeat those in eCommModuleCommands. &amp;H9A is named
        ''' GET_COM_MODULE_VERSION_9AH here but COMMODULE_GET_VERSION_9AH there.
        ''' </summary>
        GET_COM_MODULE_VERSION_9AH = &H9A
        COMMODULE_SET_GLOBALS_91H = &H91
        COMMODULE_GET_GLOBALS_92H = &H92
        COMMODULE_TEST_9FH = &H9F
        FACEPACK_TEST_0FH = &HF

        SET_PHONE_INFO = &HF9

        'Custom Command for side loading
        Custom_Command = &H3E7  '999
    End Enum

    ''' <summary>
    ''' With no explicit values, High is 0, Med is 1 and Low is 2, so a new variable of this type
    ''' starts at High.
    ''' </summary>
    Public Enum eBytePosition : High : Med : Low : End Enum

    ''' <summary>
    ''' None = 0 is the value a new variable of this type holds before assignment. Many codes match
    ''' eACCcommands (for example &amp;H51 to &amp;H5D), but get and set globals are &amp;H3 and
    ''' &amp;H4 here against &amp;H1 and &amp;H2 there. As separate enum types, the two can only be
    ''' compared after conversion to their numeric values.
    ''' </summary>
    Public Enum ePHXcommands
        None = 0
        ' Commands from the server
        phx_SET_GLOBALS_03H = &H3
        phx_GET_GLOBALS_04H = &H4
        phx_HEARTBEAT_05H = &H5

        phx_MUTE_06H = &H6
        phx_RESET_MUTE_07H = &H7
        phx_RESET_HEARTBEAT_08H = &H8
        phx_FORCE_HEARTBEAT_09H = &H9
        phx_REPORT_VERSIONS_0AH = &HA
        phx_EASY_RETRIEVE_0BH = &HB

        'Maintenance                                                
        phx_SET_CONTACT_INFO_11H = &H11
        phx_SET_PROGRAM_NAMES_15H = &H15
        phx_SET_STATION_BLK_PARAMS_18H = &H18
        phx_SET_FLOW_SENSOR_19H = &H19
        phx_SET_FCP_SCHEDULE_1AH = &H1A
        phx_SET_FCP_RUNTIMES_21H = &H21
        phx_SET_SENSOR_ACTION_4DH = &H4D

        phx_GET_SENSOR_ACTION_4CH = &H4C

        phx_SET_GLOBAL_ADJUST_23H = &H23
        phx_STOP_STATIONS_24H = &H24
        phx_DELETE_ONE_DAY_SYSEVENTS_25H = &H25
        phx_PURGE_LOG_28H = &H28
        phx_RESET_CONTROLLER_DATA_29H = &H29
        phx_STOP_PROGRAM_2BH = &H2B
        phx_SET_SYSTEM_EVENTS_2CH = &H2C

        phx_REPORT_PROGRAM_NAME_49H = &H49
        phx_REPORT_STATION_BLOCKS_4BH = &H4B
        phx_REPORT_FCP_SCHEDULE_42H = &H42
        phx_REPORT_FCP_RUNTIMES_43H = &H43
        phx_REPORT_SYSTEM_EVENTS_48H = &H48

        phx_STOP_IRRIGATION_51H = &H51
        phx_PROGRAMMABLE_OFF_52H = &H52
        phx_SUSPEND_IRRIGATION_53H = &H53
        phx_CANCEL_PROGRAMMABLE_OFF_54H = &H54
        phx_CANCEL_SUSPEND_55H = &H55

        phx_START_FCP_FROM_STATION_56H = &H56
        phx_SET_SYSTEM_EVENT_MODE_57H = &H57
        phx_SET_FCP_MODE_58H = &H58
        phx_CLEAR_DISPLAY_59H = &H59
        phx_SET_PAUSE_MODE_5AH = &H5A
        phx_CANCEL_PAUSE_MODE_5BH = &H5B
        phx_START_STATION_5CH = &H5C
        phx_START_FCP_FROM_STEP_5DH = &H5D

        phx_REPORT_ACTIVE_STATIONS_71H = &H71
        phx_REPORT_MODE_ALARMS_73H = &H73
        phx_REPORT_LOGS_74H = &H74
        phx_REPORT_FLOW_79H = &H79

    End Enum

    ''' <summary>
    ''' Each value here also appears in eACCcommands, so converting between the two keeps the same
    ''' number.
    ''' </summary>
    Public Enum eCommModuleCommands
        COMMODULE_SET_GLOBALS_91H = &H91
        COMMODULE_GET_GLOBALS_92H = &H92
        COMMODULE_GET_VERSION_9AH = &H9A
        COMMODULE_TEST_9FH = &H9F
        FACEPACK_TEST_0FH = &HF
    End Enum

    ''' <summary>
    ''' NotSpecified is 0, Serial is 1 and Modem is 2; a new variable of this type starts at
    ''' NotSpecified.
    ''' </summary>
    Public Enum ePortType : NotSpecified : Serial : Modem : End Enum

#End Region

End Class
