' Shared helpers for the comm manager: labels for serial and TCP/IP ports, Infragistics styling,
' file-name checks and cleaning, Excel export through a save dialog, loading embedded images, and
' a message pump that runs only when input is waiting. Small wrapper classes hold an enum value
' and override ToString so the value shows as readable or localized text wherever the object is
' displayed. Most helpers pass failures to an UnexpectedExceptionHandler rather than throwing. A
' separate module looks up culture-specific strings from the assembly's MultiLang resources by
' numeric id.
Imports System.Resources
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports DraraRen.GlobalUtility
Imports L337Toolkit

Public Module mdlShared

    ''' <summary>
    ''' One handler instance, tagged "mdlShared", is shared by the module's methods that report
    ''' through the field rather than making their own.
    ''' </summary>
    Private _ex As New UnexpectedExceptionHandler("mdlShared")

    'Gets the description of a serial or TCPIP port.
    Public Function GetPortDescription(ByVal ps As PortSettings) As String
        Try
            ' Only Hardwire and TCPIP give a port label; every other connection type gets "<N/A>".
            Select Case ps.ConnectionType
                Case CommConnectionType.Hardwire
                    ' A hardwired serial port shows the COM number, so port 3 gives
                    ' "(COM3)".
                    Return "(COM" & ps.PortNumber & ")"

                Case CommConnectionType.TCPIP
                    Try
                        Dim ipPort As String = Trim(ps.IpAddress.ToString) & ":" & ps.IpPort
                        Return "TCPIP - " & ipPort
                    Catch ex As Exception
                    End Try
                Case Else
                    Return "<N/A>"
            End Select

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    'Styles the UltraGroupBox
    Public Sub StyleUltraGroupBox(ByVal grpBox As Infragistics.Win.Misc.UltraGroupBox)
        Try
            With grpBox
                ' The content area is painted as a vertical gradient from BackColor to BackColor2
                ' across the whole element.
                .ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
                .ContentAreaAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
                .ContentAreaAppearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
                .ContentAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ContentAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
            End With
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same gradient direction and colour pair as StyleUltraGroupBox to the grid's
    ''' layout, so the two match only while both keep the same values.
    ''' </summary>
    Public Sub StyleUltraGrid(ByVal grdObj As Infragistics.Win.UltraWinGrid.UltraGrid)
        Try
            With grdObj
                .DisplayLayout.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
                .DisplayLayout.Appearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
                .DisplayLayout.Appearance.BackColor = Color.FromArgb(217, 217, 217)
                .DisplayLayout.Appearance.BackColor2 = Color.FromArgb(124, 140, 156)
            End With
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False for Nothing and True for any other string with no character from
    ''' GetInvalidPathChars, so an empty string passes; it does not check the stricter file-name
    ''' character set.
    ''' </summary>
    Public Function IsValidFileNameOrPath(ByVal name As String) As Boolean
        If name Is Nothing Then Return False

        ' Check for invalid characters
        Dim c As Char
        For Each c In IO.Path.GetInvalidPathChars
            ' InStr is 1-based and returns 0 when the character is absent, so any positive result
            ' means an invalid character is present.
            If (InStr(name, c) > 0) Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Offers a save dialog that starts in the common application data "\Data" folder with the
    ''' suggested name, then exports the reporter's grid to the chosen .xls file and tries to open
    ''' it.
    ''' </summary>
    Public Function ExportToExcel(ByVal ctlReporter As ctlUltraReportPrinter, ByVal ogrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal fileNameNoExt As String) As Object
        Dim sf As New SaveFileDialog
        Try
            Dim initialFolder As String
            Dim fileName As String
            initialFolder = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data"
            fileName = fileNameNoExt
            sf.DefaultExt = "xls"
            sf.InitialDirectory = initialFolder
            sf.Filter = "Excel files (*.xls)|*.xls"
            ' FileName is set to the full folder-plus-name path, so the dialog opens with that
            ' file already proposed.
            initialFolder = initialFolder & "\" & fileName
            sf.FileName = initialFolder
            Select Case sf.ShowDialog()
                ' Only OK or Yes continues; any other dialog result leaves at once, and the
                ' Finally block still disposes the dialog.
                Case DialogResult.OK, DialogResult.Yes
                    If sf.FileName.Length > 0 Then
                        initialFolder = sf.FileName
                        ' The export runs only when the reporter accepts the passed grid, and it
                        ' writes ctlReporter.GridPointer to the chosen path.
                        If ctlReporter.CanShowPreview(ogrid) Then
                            ctlReporter.UltraGridExcelExporter1.Export(ctlReporter.GridPointer, initialFolder)
                            Try
                                ' Opens the new file with whatever program the shell associates
                                ' with it; a failure here is ignored so that the completed export
                                ' still counts.
                                System.Diagnostics.Process.Start(initialFolder)
                            Catch ex As Exception

                            End Try
                        End If

                    End If
                Case Else
                    Exit Function
            End Select

        Catch ex As Exception
            Dim _ex As New UnexpectedExceptionHandler("mdlShared")
            _ex.HandleException(ex, True)
        Finally
            Try
                ' Runs on every path, including the early Exit Function, so the dialog's resources
                ' are released however the method ends.
                If Not sf Is Nothing Then sf.Dispose()
            Catch
            End Try
        End Try
    End Function

    Friend Enum ImageResType_e
        Bitmap
        Icon
    End Enum

#Region "GetEmbeddedImageResource"
    ''' <summary>
    ''' Scans the executing assembly's manifest resources for one whose last two dot-separated parts
    ''' equal imageName plus ".bmp" or ".ico", and returns a Bitmap or Icon built from its stream;
    ''' if none match, the Object result is Nothing.
    ''' </summary>
    Friend Function GetEmbeddedImageResource(ByVal imageName As String, ByVal resType As ImageResType_e) As Object
        Try
            Dim imageThisAssembly As Reflection.Assembly
            imageThisAssembly = Reflection.Assembly.GetExecutingAssembly
            Dim resNames As String() = imageThisAssembly.GetManifestResourceNames()
            Dim resName As String

            Dim i As Integer
            For i = 0 To resNames.GetUpperBound(0)
                Dim strParts() As String = Split(resNames(i), ".", , vbTextCompare)

                If resType = ImageResType_e.Bitmap Then
                    resName = strParts(strParts.GetUpperBound(0) - 1) & "." & strParts(strParts.GetUpperBound(0))
                    If resName = imageName & ".bmp" Then
                        Dim s As IO.Stream = imageThisAssembly.GetManifestResourceStream(resNames(i))
                        Dim bmp As New Bitmap(s)
                        If Not bmp Is Nothing Then
                            ' Magenta pixels become transparent, so bitmaps drawn with a magenta
                            ' background show through on toolbars and buttons.
                            bmp.MakeTransparent(Color.Magenta)
                            Return bmp
                        End If
                    End If
                Else
                    resName = strParts(strParts.GetUpperBound(0) - 1) & "." & strParts(strParts.GetUpperBound(0))
                    If resName = imageName & ".ico" Then
                        Dim s As IO.Stream = imageThisAssembly.GetManifestResourceStream(resNames(i))
                        Dim bmp As New Icon(s)
                        If Not bmp Is Nothing Then Return bmp
                    End If
                End If
            Next

        Catch ex As Exception
            ' Any failure is re-thrown as a plain Exception that carries only the original
            ' message, so the original type and stack trace do not reach the caller.
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region

#Region "clsDoEvents"
    ''' <summary>
    ''' Calls Application.DoEvents only when GetQueueStatus reports waiting messages of the chosen
    ''' kinds, which avoids pumping an empty queue inside long loops.
    ''' </summary>
    Public Class clsDoEvents
        Private Declare Function GetQueueStatus Lib "user32" (ByVal fuFlags As Integer) As Integer
        Private Const QS_HOTKEY As Integer = 128
        Private Const QS_KEY As Integer = 1
        Private Const QS_MOUSEBUTTON As Integer = 4
        Private Const QS_MOUSEMOVE As Integer = 2
        Private Const QS_PAINT As Integer = 32
        Private Const QS_POSTMESSAGE As Integer = 8
        Private Const QS_SENDMESSAGE As Integer = 64
        Private Const QS_TIMER As Integer = 16
        ''' <summary>
        ''' The composite masks are OR-ed from the single-bit QS flags above, so each composite
        ''' matches any of the message kinds it includes.
        ''' </summary>
        Private Const QS_MOUSE As Integer = (QS_MOUSEMOVE Or QS_MOUSEBUTTON)
        Private Const QS_INPUT As Integer = (QS_MOUSE Or QS_KEY)
        Private Const QS_ALLEVENTS As Integer = (QS_INPUT Or QS_POSTMESSAGE Or QS_TIMER Or QS_PAINT Or QS_HOTKEY)
        Private Const QS_ALLINPUT As Integer = (QS_SENDMESSAGE Or QS_PAINT Or QS_TIMER Or QS_POSTMESSAGE Or QS_MOUSEBUTTON Or QS_MOUSEMOVE Or QS_HOTKEY Or QS_KEY)

        Private Const QS_MESSAGES As Integer = (QS_SENDMESSAGE Or QS_POSTMESSAGE)
        Private Const QS_STANDARD As Integer = (QS_HOTKEY Or QS_PAINT Or QS_MOUSEBUTTON Or QS_KEY)



        'local variable(s) to hold property value(s)
        Private m_lQueueUsed As QueueMessagesUsed

        Public Enum QueueMessagesUsed As Integer
            All_Inputs = QS_ALLINPUT
            All_Events = QS_ALLEVENTS
            Standard = QS_STANDARD
            Messages = QS_MESSAGES
            InputOnly = QS_INPUT
            Mouse = QS_MOUSE
            MouseMove = QS_MOUSEMOVE
            Timer = QS_TIMER
            PostedMessageQueue = QS_POSTMESSAGE
            ' Other spellings the other parts use for the same values
            CrcThere = Standard
            SensorCmdBuffer = Standard
        End Enum
        Public Property QueueUsed() As QueueMessagesUsed
            Get
                QueueUsed = m_lQueueUsed
            End Get
            Set(ByVal Value As QueueMessagesUsed)
                m_lQueueUsed = Value
            End Set
        End Property
        Public Sub GetInputState()
            Try
                ' A nonzero return converts to True, so DoEvents runs whenever any queued message
                ' matches the mask.
                If GetQueueStatus(m_lQueueUsed) Then
                    Application.DoEvents()
                End If
            Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
                ' No user32 here (Mono): pump the queue on every pass.
                Application.DoEvents()
            End Try
        End Sub

        Public Sub New()
            MyBase.New()
            m_lQueueUsed = QueueMessagesUsed.All_Inputs
        End Sub

    End Class
#End Region

#Region "AlarmSyncInterval"
    Public Class AlarmSyncIntervalWrapper
        ''' <summary>
        ''' Holds the AlarmSyncInterval_e value that ToString renders.
        ''' </summary>
        Private _value As AlarmSyncInterval_e

        Public Sub New()

        End Sub

        Public Sub New(ByVal syncInt As AlarmSyncInterval_e)
            Me._value = syncInt
        End Sub

        Public Property Value() As AlarmSyncInterval_e
            Get
                Return (Me._value)
            End Get
            Set(ByVal Value As AlarmSyncInterval_e)
                Me._value = Value
            End Set
        End Property

        ''' <summary>
        ''' UseAutoSync and the value 24 map to fixed strings; other values up to 50 are passed
        ''' unchanged to the "MDLS_0MINUTE_457" format, and larger ones are divided by 60 and passed
        ''' to the "MDLS_0HOURS_458" format.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case Me._value
                Case AlarmSyncInterval_e.UseAutoSync '[None]
                    Return (I18n.GetString("MDLS_NONE_2192"))
                Case 24
                    Return (I18n.GetString("FRMD_DAILY_1801"))
                Case Else
                    If CInt(Me._value) <= 50 Then
                        Return (String.Format(I18n.GetString("MDLS_0MINUTE_457"), CInt(Me._value).ToString))
                    Else
                        ' CInt rounds to even on halves, so 90 gives 1.5 and then 2, and 150 gives
                        ' 2.5 and then 2, while 1440 gives exactly 24 and returns the daily text.
                        Dim hours As Integer = CInt(CInt(Me._value) / 60)
                        If hours = 24 Then
                            Return (I18n.GetString("FRMD_DAILY_1801"))
                        Else
                            Return (String.Format(I18n.GetString("MDLS_0HOURS_458"), CInt(CInt(Me._value) / 60).ToString))
                        End If
                    End If
            End Select
        End Function
    End Class
#End Region

#Region "SyncInterval"
    Public Class SyncIntervalWrapper
        Private _value As SyncInterval_e

        Public Sub New()

        End Sub

        Public Sub New(ByVal syncInt As SyncInterval_e)
            Me._value = syncInt
        End Sub

        Public Property Value() As SyncInterval_e
            Get
                Return (Me._value)
            End Get
            Set(ByVal Value As SyncInterval_e)
                Me._value = Value
            End Set
        End Property

        ''' <summary>
        ''' None and Daily get fixed strings; any other value is formatted with its number, using
        ''' the "MDLS_0HOURS_458" key above 1 and "MDLS_HOUR_2152" for 1 or less.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case Me._value
                Case SyncInterval_e.None
                    Return (I18n.GetString("CTLP_NONE_2072"))
                Case SyncInterval_e.Daily
                    Return (I18n.GetString("FRMD_DAILY_1801"))
                Case Else
                    If CInt(Me._value) > 1 Then
                        Return (String.Format(I18n.GetString("MDLS_0HOURS_458"), CInt(Me._value).ToString))
                    Else
                        Return (String.Format(I18n.GetString("MDLS_HOUR_2152"), CInt(Me._value).ToString))
                    End If
            End Select
        End Function
    End Class

#End Region

#Region "Comport"
    ''' <summary>
    ''' Port numbers map one to one onto values 1 through 256, with None as 0.
    ''' </summary>
    Public Enum CommPort_e As Integer
        [None] = 0
        Comm_1 = 1
        Comm_2 = 2
        Comm_3 = 3
        Comm_4 = 4
        Comm_5 = 5
        Comm_6 = 6
        Comm_7 = 7
        Comm_8 = 8
        Comm_9 = 9
        Comm_10 = 10
        Comm_11 = 11
        Comm_12 = 12
        Comm_13 = 13
        Comm_14 = 14
        Comm_15 = 15
        Comm_16 = 16
        Comm_17 = 17
        Comm_18 = 18
        Comm_19 = 19
        Comm_20 = 20
        Comm_21 = 21
        Comm_22 = 22
        Comm_23 = 23
        Comm_24 = 24
        Comm_25 = 25
        Comm_26 = 26
        Comm_27 = 27
        Comm_28 = 28
        Comm_29 = 29
        Comm_30 = 30
        Comm_31 = 31
        Comm_32 = 32
        Comm_33 = 33
        Comm_34 = 34
        Comm_35 = 35
        Comm_36 = 36
        Comm_37 = 37
        Comm_38 = 38
        Comm_39 = 39
        Comm_40 = 40
        Comm_41 = 41
        Comm_42 = 42
        Comm_43 = 43
        Comm_44 = 44
        Comm_45 = 45
        Comm_46 = 46
        Comm_47 = 47
        Comm_48 = 48
        Comm_49 = 49
        Comm_50 = 50
        Comm_51 = 51
        Comm_52 = 52
        Comm_53 = 53
        Comm_54 = 54
        Comm_55 = 55
        Comm_56 = 56
        Comm_57 = 57
        Comm_58 = 58
        Comm_59 = 59
        Comm_60 = 60
        Comm_61 = 61
        Comm_62 = 62
        Comm_63 = 63
        Comm_64 = 64
        Comm_65 = 65
        Comm_66 = 66
        Comm_67 = 67
        Comm_68 = 68
        Comm_69 = 69
        Comm_70 = 70
        Comm_71 = 71
        Comm_72 = 72
        Comm_73 = 73
        Comm_74 = 74
        Comm_75 = 75
        Comm_76 = 76
        Comm_77 = 77
        Comm_78 = 78
        Comm_79 = 79
        Comm_80 = 80
        Comm_81 = 81
        Comm_82 = 82
        Comm_83 = 83
        Comm_84 = 84
        Comm_85 = 85
        Comm_86 = 86
        Comm_87 = 87
        Comm_88 = 88
        Comm_89 = 89
        Comm_90 = 90
        Comm_91 = 91
        Comm_92 = 92
        Comm_93 = 93
        Comm_94 = 94
        Comm_95 = 95
        Comm_96 = 96
        Comm_97 = 97
        Comm_98 = 98
        Comm_99 = 99
        Comm_100 = 100
        Comm_101 = 101
        Comm_102 = 102
        Comm_103 = 103
        Comm_104 = 104
        Comm_105 = 105
        Comm_106 = 106
        Comm_107 = 107
        Comm_108 = 108
        Comm_109 = 109
        Comm_110 = 110
        Comm_111 = 111
        Comm_112 = 112
        Comm_113 = 113
        Comm_114 = 114
        Comm_115 = 115
        Comm_116 = 116
        Comm_117 = 117
        Comm_118 = 118
        Comm_119 = 119
        Comm_120 = 120
        Comm_121 = 121
        Comm_122 = 122
        Comm_123 = 123
        Comm_124 = 124
        Comm_125 = 125
        Comm_126 = 126
        Comm_127 = 127
        Comm_128 = 128
        Comm_129 = 129
        Comm_130 = 130
        Comm_131 = 131
        Comm_132 = 132
        Comm_133 = 133
        Comm_134 = 134
        Comm_135 = 135
        Comm_136 = 136
        Comm_137 = 137
        Comm_138 = 138
        Comm_139 = 139
        Comm_140 = 140
        Comm_141 = 141
        Comm_142 = 142
        Comm_143 = 143
        Comm_144 = 144
        Comm_145 = 145
        Comm_146 = 146
        Comm_147 = 147
        Comm_148 = 148
        Comm_149 = 149
        Comm_150 = 150
        Comm_151 = 151
        Comm_152 = 152
        Comm_153 = 153
        Comm_154 = 154
        Comm_155 = 155
        Comm_156 = 156
        Comm_157 = 157
        Comm_158 = 158
        Comm_159 = 159
        Comm_160 = 160
        Comm_161 = 161
        Comm_162 = 162
        Comm_163 = 163
        Comm_164 = 164
        Comm_165 = 165
        Comm_166 = 166
        Comm_167 = 167
        Comm_168 = 168
        Comm_169 = 169
        Comm_170 = 170
        Comm_171 = 171
        Comm_172 = 172
        Comm_173 = 173
        Comm_174 = 174
        Comm_175 = 175
        Comm_176 = 176
        Comm_177 = 177
        Comm_178 = 178
        Comm_179 = 179
        Comm_180 = 180
        Comm_181 = 181
        Comm_182 = 182
        Comm_183 = 183
        Comm_184 = 184
        Comm_185 = 185
        Comm_186 = 186
        Comm_187 = 187
        Comm_188 = 188
        Comm_189 = 189
        Comm_190 = 190
        Comm_191 = 191
        Comm_192 = 192
        Comm_193 = 193
        Comm_194 = 194
        Comm_195 = 195
        Comm_196 = 196
        Comm_197 = 197
        Comm_198 = 198
        Comm_199 = 199
        Comm_200 = 200
        Comm_201 = 201
        Comm_202 = 202
        Comm_203 = 203
        Comm_204 = 204
        Comm_205 = 205
        Comm_206 = 206
        Comm_207 = 207
        Comm_208 = 208
        Comm_209 = 209
        Comm_210 = 210
        Comm_211 = 211
        Comm_212 = 212
        Comm_213 = 213
        Comm_214 = 214
        Comm_215 = 215
        Comm_216 = 216
        Comm_217 = 217
        Comm_218 = 218
        Comm_219 = 219
        Comm_220 = 220
        Comm_221 = 221
        Comm_222 = 222
        Comm_223 = 223
        Comm_224 = 224
        Comm_225 = 225
        Comm_226 = 226
        Comm_227 = 227
        Comm_228 = 228
        Comm_229 = 229
        Comm_230 = 230
        Comm_231 = 231
        Comm_232 = 232
        Comm_233 = 233
        Comm_234 = 234
        Comm_235 = 235
        Comm_236 = 236
        Comm_237 = 237
        Comm_238 = 238
        Comm_239 = 239
        Comm_240 = 240
        Comm_241 = 241
        Comm_242 = 242
        Comm_243 = 243
        Comm_244 = 244
        Comm_245 = 245
        Comm_246 = 246
        Comm_247 = 247
        Comm_248 = 248
        Comm_249 = 249
        Comm_250 = 250
        Comm_251 = 251
        Comm_252 = 252
        Comm_253 = 253
        Comm_254 = 254
        Comm_255 = 255
        Comm_256 = 256
        ' Other spellings the other parts use for the same values
        COM8 = Comm_8
        noport = [None]
    End Enum

    Public Class ComportEnumWrapper

        Private _value As GenericCommManager.CommPort_e

        Public Sub New()
        End Sub

        Public Sub New(ByVal cpe As CommPort_e)
            Value = cpe
        End Sub

        Public Property Value() As GenericCommManager.CommPort_e
            Get
                Return _value
            End Get
            Set(ByVal Value As CommPort_e)
                _value = Value
            End Set
        End Property

        ''' <summary>
        ''' The &amp; operator turns the enum into its numeric text, so Comm_3 gives "COM3"; None
        ''' gives "NONE".
        ''' </summary>
        Public Overrides Function ToString() As String
            If Value = CommPort_e.None Then
                Return "NONE"
            Else
                Return "COM" & _value
            End If
        End Function
    End Class
#End Region

#Region "LEDCommStatus"
    ''' <summary>
    ''' Only three distinct values exist; every alias below collapses onto Idle, Transmitting or
    ''' Receiving.
    ''' </summary>
    Public Enum LEDCommStatus_e As Integer
        Idle = 0
        Transmitting = 1
        Receiving = 2
        ' Other spellings the other parts use for the same values
        CommDisconnected = Idle
        NO_STATUS = Idle
        OFF = Idle
        INBOUND_STATUS = Receiving
        OUTBOUND_STATUS = Transmitting
    End Enum
#End Region

#Region "FileNameHelper"
    Public Class FileNameHelper

        ''' <summary>
        ''' Trims the name, strips invalid file-name characters, drops one leading underscore and
        ''' keeps at most 50 characters; for example, "  _Report:1  " becomes "_Report1" and then
        ''' "Report1".
        ''' </summary>
        Public Shared Function RemoveInvalidCharacters(ByVal name As String) As String
            Try
                If name Is Nothing Then
                    ' Thrown inside the Try, so a Nothing argument reaches the local handler like
                    ' any other failure instead of reaching the caller.
                    Throw New ArgumentNullException("name")
                End If

                ' Trim whitespace
                name = name.Trim

                Dim fixedName As String
                Dim regex As System.Text.RegularExpressions.Regex

                ' Get the Regex for the invalid characters
                regex = GetCharacterRemovalRegex(IO.Path.GetInvalidFileNameChars)

                ' Remove invalid characters
                fixedName = regex.Replace(name, String.Empty)

                ' If the first character is a '_' then remove it
                If fixedName.StartsWith("_") Then
                    fixedName = fixedName.Substring(1)
                End If

                ' Truncate the string if it is too long
                If fixedName.Length > 50 Then
                    fixedName = fixedName.Substring(0, 50)
                End If

                Return fixedName

            Catch ex As Exception
                Dim _ex As New UnexpectedExceptionHandler("mdlShard")
                _ex.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Builds a regex that matches any single character from the array, so Replace can delete
        ''' each occurrence in one pass; it is rebuilt on every call.
        ''' </summary>
        Private Shared Function GetCharacterRemovalRegex(ByVal invalidCharacters As Char()) As System.Text.RegularExpressions.Regex
            Try
                If invalidCharacters Is Nothing Then
                    Throw New ArgumentNullException("invalidCharacters")
                End If
                If invalidCharacters.Length = 0 Then
                    Throw New ArgumentException("invalidCharacters can not be empty.", "invalidCharacters")
                End If

                ' Create an array of escaped characters
                Dim escapedCharacters As String()
                ReDim escapedCharacters(invalidCharacters.Length - 1)

                Dim i As Integer = 0
                Dim character As String

                ' Escape each of the characters
                For Each c As Char In invalidCharacters
                    character = c
                    ' Escaping keeps regex metacharacters literal; for example '|' becomes "\|",
                    ' so the set {'<', '|'} joins to the pattern "<|\|".
                    escapedCharacters(i) = Text.RegularExpressions.Regex.Escape(character)
                    i += 1
                Next

                ' Join the characters into a Regex like alternation, and create a new Regex using the result
                Return New System.Text.RegularExpressions.Regex(String.Join("|", escapedCharacters))

            Catch ex As Exception
                Dim _ex As New UnexpectedExceptionHandler("mdlShard")
                _ex.HandleException(ex, True)
            End Try

        End Function

    End Class
#End Region

End Module

#Region "MultiLang"
Friend Module MLString
    Private RootNamespace As String = "GenericCommManager"
    ''' <summary>
    ''' The base name "GenericCommManager.MultiLang" must match the embedded resource set's name, or
    ''' every lookup through ResMgr fails.
    ''' </summary>
    Public ResMgr As New ResourceManager(RootNamespace + ".MultiLang", _
                                         Assembly.GetExecutingAssembly())
    Public SupportedCultures As String() = New String() {"en", "fr", "it", "es", "de"}

    Public Sub ml_UseCulture(ByVal ci As CultureInfo)
        ' Sets only the calling thread's UI culture, which ResourceManager.GetString uses when no
        ' culture is passed, so other threads keep their own culture.
        Thread.CurrentThread.CurrentUICulture = ci
    End Sub
    Public Function ml_string(ByVal StringID As Integer, _
Optional ByVal Text As String = "") As String
        ' Keys are the numeric id with a leading underscore, so id 42 looks up "_42"; the Text
        ' argument plays no part in the result.
        Return ResMgr.GetString("_" & StringID.ToString())
    End Function

    Public Function ml_resource(ByVal StringID As Integer) As String
        ' Uses the same "_" plus id key as ml_string, so both return the same string for the same
        ' id.
        Return ResMgr.GetString("_" & StringID.ToString())
    End Function


End Module
#End Region
