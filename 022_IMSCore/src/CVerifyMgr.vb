' Keeps the state of a verification run: flags that steer it, the current and previous controller
' key and object type, the last result XML, a violation total, and six hashtables of object IDs
' that had flow or NWW violations at the system, site or controller level. Most members read or
' write only this instance, but the reset, AddViolation, ClearViolationDics and cFinalize go
' through Globals.VerifyMgr, so their effect lands on whatever instance that property returns. The
' constructor runs the reset. After that, violations are added one ID at a time and cleared
' between verifications.
Option Compare Text
Option Strict Off
Option Explicit On

''' <summary>
''' The ProgId gives COM clients a fixed name for creating this class when the assembly is exposed
''' to COM.
''' </summary>
<System.Runtime.InteropServices.ProgId("CVerifyMgr_NET.CVerifyMgr")> Public Class CVerifyMgr


#Region "Enumerations"

    ''' <summary>
    ''' The members take the default values 0, 1 and 2. AddViolation receives them as Object, so
    ''' callers can pass the plain numbers.
    ''' </summary>
    Private Enum eSysLevel
        eSystemLevel
        eSiteLevel
        eControllerLevel
    End Enum

    ''' <summary>
    ''' eViolFlow is 0 and eViolNWW is 1. AddViolation tests only for eViolFlow, so any other value
    ''' is filed as NWW.
    ''' </summary>
    Private Enum eViolationType
        eViolFlow
        eViolNWW
    End Enum
#End Region

#Region "Private Members"

    Private bln_NeedToRunVer As Boolean
    Private bln_DisplayWarning As Boolean
    Private int_VerMode As Short
    Private frm_ReminderForm As System.Windows.Forms.Form
    Private bln_ShownDialog As Boolean 'Specifies whether the reminder form is being displayed or not
    Private bln_HasViolations As Boolean
    Private bln_RunningAuto As Boolean
    Private str_LastVerificationXML As String
    ''' <summary>
    ''' The total is not derived from the violation tables; it holds whatever value was last set.
    ''' </summary>
    Private int_TotalViolations As Integer
    Private str_CurrentControllerKey As String
    Private str_CurrentObjectType As String
    Private str_LastControllerKey As String
    Private str_LastObjectType As String
    Private bln_ControllerLostFocus As Boolean
    Private bln_RunVerify As Boolean
    Private bln_RunForSynch As Boolean
    Private bln_Abort As Boolean
    ''' <summary>
    ''' Held as Object with no checks, so any value that is set comes back unchanged.
    ''' </summary>
    Private mVerStatus As Object

    ''' <summary>
    ''' These instance tables are replaced on each init. AddViolation and ClearViolationDics work on
    ''' the tables exposed by Globals.VerifyMgr instead.
    ''' </summary>
    Private gFlowViolationsByController As Hashtable
    Private gFlowViolationsBySite As Hashtable
    Private gFlowViolationsBySystem As Hashtable
    Private gNWWViolationsByController As Hashtable
    Private gNWWViolationsBySite As Hashtable
    Private gNWWViolationsBySystem As Hashtable
#End Region

#Region "Properties"

    ''' <summary>
    ''' Empties the six tables reached through Globals.VerifyMgr, not this instance's fields. Each
    ''' of those tables has to exist, because calling Clear on a table that is Nothing throws.
    ''' </summary>
    Public Sub ClearViolationDics()
        ' Clear out the violation dictionaries so that violations from an earlier
        ' verification are removed during the subsequent verifications.
        Globals.VerifyMgr.FlowViolationsByController.Clear()
        Globals.VerifyMgr.FlowViolationsBySite.Clear()
        Globals.VerifyMgr.FlowViolationsBySystem.Clear()
        Globals.VerifyMgr.NWWViolationsByController.Clear()
        Globals.VerifyMgr.NWWViolationsBySite.Clear()
        Globals.VerifyMgr.NWWViolationsBySystem.Clear()
    End Sub

    Public Property LastVerificationXML() As String
        Get
            LastVerificationXML = str_LastVerificationXML
        End Get
        Set(ByVal Value As String)
            str_LastVerificationXML = Value
        End Set
    End Property

    Public Property RunningAuto() As Boolean
        Get
            RunningAuto = bln_RunningAuto
        End Get
        Set(ByVal Value As Boolean)
            bln_RunningAuto = Value
        End Set
    End Property

    Public Property TotalViolations() As Integer
        Get
            TotalViolations = int_TotalViolations
        End Get
        Set(ByVal Value As Integer)
            int_TotalViolations = Value
        End Set
    End Property

    Public Property HasViolations() As Boolean
        Get
            HasViolations = bln_HasViolations
        End Get
        Set(ByVal Value As Boolean)
            bln_HasViolations = Value
        End Set
    End Property

    Public Property VerMode() As Short
        Get
            VerMode = int_VerMode
        End Get
        Set(ByVal Value As Short)
            int_VerMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object for callers but stored as a Form. Setting a value that is not a Form throws
    ''' InvalidCastException, while Nothing is accepted, which cFinalize uses.
    ''' </summary>
    Public Property ReminderForm() As Object
        Get
            ReminderForm = frm_ReminderForm
        End Get
        Set(ByVal Value As Object)
            frm_ReminderForm = CType(Value, System.Windows.Forms.Form)
        End Set
    End Property


    Public Property DisplayWarning() As Boolean
        Get
            DisplayWarning = bln_DisplayWarning
        End Get
        Set(ByVal Value As Boolean)
            bln_DisplayWarning = Value
        End Set
    End Property

    Public Property NeedToRunVer() As Boolean
        Get
            NeedToRunVer = bln_NeedToRunVer
        End Get
        Set(ByVal Value As Boolean)
            bln_NeedToRunVer = Value
        End Set
    End Property
    Public Property ShownDialog() As Boolean
        Get
            ShownDialog = bln_ShownDialog
        End Get
        Set(ByVal Value As Boolean)
            bln_ShownDialog = Value
        End Set
    End Property

    ''' <summary>
    ''' The six table properties hand out and replace the hashtables themselves, so changes made
    ''' through a returned table show up here, and a table set here is replaced at the next reset.
    ''' </summary>
    Public Property NWWViolationsByController() As Hashtable
        Get
            NWWViolationsByController = gNWWViolationsByController
        End Get
        Set(ByVal Value As Hashtable)
            gNWWViolationsByController = Value
        End Set
    End Property

    Public Property NWWViolationsBySite() As Hashtable
        Get
            NWWViolationsBySite = gNWWViolationsBySite
        End Get
        Set(ByVal Value As Hashtable)
            gNWWViolationsBySite = Value
        End Set
    End Property

    Public Property NWWViolationsBySystem() As Hashtable
        Get
            NWWViolationsBySystem = gNWWViolationsBySystem
        End Get
        Set(ByVal Value As Hashtable)
            gNWWViolationsBySystem = Value
        End Set
    End Property

    Public Property FlowViolationsByController() As Hashtable
        Get
            FlowViolationsByController = gFlowViolationsByController
        End Get
        Set(ByVal Value As Hashtable)
            gFlowViolationsByController = Value
        End Set
    End Property

    Public Property FlowViolationsBySite() As Hashtable
        Get
            FlowViolationsBySite = gFlowViolationsBySite
        End Get
        Set(ByVal Value As Hashtable)
            gFlowViolationsBySite = Value
        End Set
    End Property

    Public Property FlowViolationsBySystem() As Hashtable
        Get
            FlowViolationsBySystem = gFlowViolationsBySystem
        End Get
        Set(ByVal Value As Hashtable)
            gFlowViolationsBySystem = Value
        End Set
    End Property

    Public Property CurrentControllerKey() As String
        Get
            CurrentControllerKey = str_CurrentControllerKey
        End Get
        Set(ByVal Value As String)
            str_CurrentControllerKey = Value
        End Set
    End Property

    Public Property ControllerLostFocus() As Boolean
        Get
            ControllerLostFocus = bln_ControllerLostFocus
        End Get
        Set(ByVal Value As Boolean)
            bln_ControllerLostFocus = Value
        End Set
    End Property


    Public Property RunVerify() As Boolean
        Get
            RunVerify = bln_RunVerify
        End Get
        Set(ByVal Value As Boolean)
            bln_RunVerify = Value
        End Set
    End Property

    Public Property LastControllerKey() As String
        Get
            LastControllerKey = str_LastControllerKey
        End Get
        Set(ByVal Value As String)
            str_LastControllerKey = Value
        End Set
    End Property

    Public Property LastObjectType() As String
        Get
            LastObjectType = str_LastObjectType
        End Get
        Set(ByVal Value As String)
            str_LastObjectType = Value
        End Set
    End Property

    Public Property CurrentObjectType() As String
        Get
            CurrentObjectType = str_CurrentObjectType
        End Get
        Set(ByVal Value As String)
            str_CurrentObjectType = Value
        End Set
    End Property


    Public Property VerStatus() As Object
        Get
            VerStatus = mVerStatus
        End Get
        Set(ByVal Value As Object)
            mVerStatus = Value
        End Set
    End Property

    Public Property Abort() As Boolean
        Get
            Abort = bln_Abort
        End Get
        Set(ByVal Value As Boolean)
            bln_Abort = Value
        End Set
    End Property

    Public Property RunForSynch() As Boolean
        Get
            RunForSynch = bln_RunForSynch
        End Get
        Set(ByVal Value As Boolean)
            bln_RunForSynch = Value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Called from the constructor. The flags are set on Globals.VerifyMgr and the tables on this
    ''' instance. Every exception is swallowed, so if reaching Globals.VerifyMgr fails at the first
    ''' step, the later steps are skipped and this instance's tables stay Nothing.
    ''' </summary>
    Private Sub cInitVariables()
        '**********************************************************************************
        '  Procedure:  cInitVariables
        '
        '
        '  This procedure initializes module level variable between verifications.
        '  Each time the verification manager class is used for a new verification,
        '  the variables are reinitialized.
        '
        '**********************************************************************************
        Try

            ' Reboot HashTable variables every time verifications are run
            ' to avoid duplicate violation records in the List boxes of the Verification...Dialog

            Globals.VerifyMgr.ControllerLostFocus = False

            ' Each reset turns warnings on and turns Abort and RunForSynch off, so a new run
            ' starts without an earlier cancel or sync request.
            Globals.VerifyMgr.DisplayWarning = True

            Globals.VerifyMgr.Abort = False

            Globals.VerifyMgr.RunForSynch = False

            ' New tables are created rather than cleared, so a table handed out earlier through a
            ' property keeps its old contents while this instance starts empty.
            gFlowViolationsByController = New Hashtable
            gFlowViolationsBySite = New Hashtable
            gFlowViolationsBySystem = New Hashtable

            gNWWViolationsByController = New Hashtable
            gNWWViolationsBySite = New Hashtable
            gNWWViolationsBySystem = New Hashtable

        Catch exc As Exception

        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        ' Resets the shared flags on Globals.VerifyMgr as well as this instance's tables.
        ' Exceptions during the reset are swallowed, so construction does not fail.
        Me.cInitVariables()
    End Sub

    ''' <summary>
    ''' Records one object ID as a set member: the key and the value are both the ID, and
    ''' ContainsKey skips IDs already present. For example, AddViolation(1, 0, 42) selects
    ''' eSiteLevel and eViolFlow and adds 42 to FlowViolationsBySite; a second identical call
    ''' changes nothing. A sysLevel outside 0 to 2 matches no Case, so nothing is recorded.
    ''' </summary>
    Public Sub AddViolation(ByVal sysLevel As Object, ByVal violType As Object, ByVal objectID As Integer)
        '**************************************************************************
        '  Procedure: AddViolation
        '  Input:  Enumerated Variable to specify the system level (site, controller, system)
        '          Type of violation (flow, NWW)
        '          Object ID
        '
        '  Output: Inserts the object ID of the system that had the violation to the
        '          the correct collection.
        '**************************************************************************

        Select Case sysLevel
            ' The Object argument is compared with the enum value late-bound, so a boxed Integer
            ' or Short 0 matches eSystemLevel.
            Case eSysLevel.eSystemLevel  ' Case when control is detected at the system level

                Select Case violType
                    Case eViolationType.eViolFlow
                        ' There was flow violation -- add to the collection
                        If Globals.VerifyMgr.FlowViolationsBySystem.ContainsKey(objectID) = False Then
                            Globals.VerifyMgr.FlowViolationsBySystem.Add(objectID, objectID)
                        End If

                    ' Any violType other than eViolFlow lands here, so AddViolation(0, 7, 5) adds
                    ' 5 to NWWViolationsBySystem.
                    Case Else
                        If Globals.VerifyMgr.NWWViolationsBySystem.ContainsKey(objectID) = False Then
                            Globals.VerifyMgr.NWWViolationsBySystem.Add(objectID, objectID)
                        End If
                End Select

            Case eSysLevel.eSiteLevel
                Select Case violType
                    Case eViolationType.eViolFlow
                        '   There was Site violation - add to the collection
                        If Globals.VerifyMgr.FlowViolationsBySite.ContainsKey(objectID) = False Then
                            Globals.VerifyMgr.FlowViolationsBySite.Add(objectID, objectID)
                        End If

                    Case Else
                        If Globals.VerifyMgr.NWWViolationsBySite.ContainsKey(objectID) = False Then
                            Globals.VerifyMgr.NWWViolationsBySite.Add(objectID, objectID)
                        End If
                End Select

            ' Controller-level IDs go to the ByController tables, so AddViolation(2, 1, 9) adds 9
            ' to NWWViolationsByController.
            Case eSysLevel.eControllerLevel
                Select Case violType
                    Case eViolationType.eViolFlow
                        ' There was a controller violation - add to the collection
                        If Globals.VerifyMgr.FlowViolationsByController.ContainsKey(objectID) = False Then
                            Globals.VerifyMgr.FlowViolationsByController.Add(objectID, objectID)
                        End If

                    Case Else
                        If Globals.VerifyMgr.NWWViolationsByController.ContainsKey(objectID) = False Then
                            Globals.VerifyMgr.NWWViolationsByController.Add(objectID, objectID)
                        End If
                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Clears the reminder form reference on Globals.VerifyMgr, not on this instance. The form
    ''' object itself is not closed or disposed here.
    ''' </summary>
    Private Sub cFinalize()
        '**********************************************************************************
        '  Procedure:  cFinalize
        '
        '  Input:  none
        '
        '  Note1:   This procedure releases the captive reminder form that is created
        '           at startup.
        '**********************************************************************************

        Globals.VerifyMgr.ReminderForm = Nothing

    End Sub

#End Region

End Class
