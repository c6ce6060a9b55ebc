' Holds seven boolean flags, one per manual watering mode, that tell the controller whether
' ET-deficit irrigation applies when that mode runs. Every flag starts True. A flag set through
' its property, outside a load, marks this object UNSAVEDUNSENT. The DataStatus setter then passes
' that state up to the owning controller and to its site's system. InitToTrue and InitToFalse
' change flags by property name, and each instance gets a random ID from one shared generator.
Namespace CoreFramework

    ''' <summary>
    ''' provides the settings describing what type of ET related irrigation to apply when in manual mode.
    ''' </summary>
    Public Class ETManualIrrigationDeficitRules
        Implements ControllerEmulation.SharedLib.IDataObject

        ''' <summary>
        ''' we dont care about the value.  for uniqueness only
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(False)> Public ID As Integer


        ''' <summary>
        ''' All seven flags default to True, so a new object enables ET rules for every manual mode
        ''' until a setter or InitToFalse clears one.
        ''' </summary>
        Private m_MaintenanceRadioManualSingleStationMode As Boolean = True
        Private m_MaintenanceRadioManualSSGMode As Boolean = True
        Private m_ICRManualSingleStationMode As Boolean = True
        Private m_ManualOneStationMode As Boolean = True
        Private m_ManualProgramMode As Boolean = True
        Private m_ICRManualProgramMode As Boolean = True
        Private m_CustomManualProgramMode As Boolean = True

        ''' <summary>
        ''' The owning controller. It may be Nothing, and then status changes are kept on this
        ''' object only and go no further.
        ''' </summary>
        Private m_Ctrlr As ControllerBase
        <System.ComponentModel.Browsable(False)> _
        Public Property Controller() As ControllerBase
            Get
                Return m_Ctrlr
            End Get
            Set(ByVal Value As ControllerBase)
                m_Ctrlr = Value
            End Set
        End Property

        ''' <summary>
        ''' The seven mode properties share one pattern: store the value, then mark the object
        ''' UNSAVEDUNSENT unless LoadStatusManager reports a load in progress. The setter never
        ''' compares against the old value, so assigning the value a flag already holds still marks
        ''' it dirty.
        ''' </summary>
        Public Property CustomManualProgramMode() As Boolean
            Get
                Return m_CustomManualProgramMode
            End Get
            Set(ByVal Value As Boolean)
                m_CustomManualProgramMode = Value
                ' The IsLoading check stops values read in while loading from counting as user
                ' edits.
                If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then DataStatus = ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT
            End Set
        End Property

        Public Property ICRManualProgramMode() As Boolean
            Get
                Return m_ICRManualProgramMode
            End Get
            Set(ByVal Value As Boolean)
                m_ICRManualProgramMode = Value
                If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then DataStatus = ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT
            End Set
        End Property

        Public Property ManualProgramMode() As Boolean
            Get
                Return m_ManualProgramMode
            End Get
            Set(ByVal Value As Boolean)
                m_ManualProgramMode = Value
                If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then DataStatus = ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT
            End Set
        End Property

        Public Property ManualOneStationMode() As Boolean
            Get
                Return m_ManualOneStationMode
            End Get
            Set(ByVal Value As Boolean)
                m_ManualOneStationMode = Value
                If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then DataStatus = ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT
            End Set
        End Property


        'ICR Manual Single Station 
        Public Property ICRManualSingleStationMode() As Boolean
            Get
                Return m_ICRManualSingleStationMode
            End Get
            Set(ByVal Value As Boolean)
                m_ICRManualSingleStationMode = Value
                If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then DataStatus = ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT
            End Set
        End Property

        Public Property MaintenanceRadioManualSSGMode() As Boolean
            Get
                Return m_MaintenanceRadioManualSSGMode
            End Get
            Set(ByVal Value As Boolean)
                m_MaintenanceRadioManualSSGMode = Value
                If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then DataStatus = ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT
            End Set
        End Property


        Public Property MaintenanceRadioManualSingleStationMode() As Boolean
            Get
                Return m_MaintenanceRadioManualSingleStationMode
            End Get
            Set(ByVal Value As Boolean)
                m_MaintenanceRadioManualSingleStationMode = Value
                If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then DataStatus = ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT
            End Set
        End Property

        ''' <summary>
        ''' Starts as SENTTOCONTROLLER, so a freshly built object counts as in sync until a setter
        ''' runs outside a load.
        ''' </summary>
        Private m_datastatus As ControllerEmulation.SharedLib.DataStatus_e = ControllerEmulation.SharedLib.DataStatus_e.SENTTOCONTROLLER
        Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
            Get
                Return m_datastatus
            End Get
            Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)
                ' IMMSTools.IsNewstatusValid decides whether the move from the current status to
                ' Value is accepted. When it rejects the move, nothing changes here or on the
                ' controller.
                If IMMSTools.IsNewstatusValid(m_datastatus, Value) Then
                    m_datastatus = Value
                    ' Only these three states are passed up. Any other accepted status is stored
                    ' here without touching the controller.
                    Select Case m_datastatus
                        Case ControllerEmulation.SharedLib.DataStatus_e.SENTTOCONTROLLER, ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT, ControllerEmulation.SharedLib.DataStatus_e.UPTODATE
                            If Not Controller Is Nothing Then
                                ' Whichever of the three states this object took, the site's
                                ' system and the controller are both set to UNSAVEDUNSENT, system
                                ' first. This requires Controller.Site and its System to be set
                                ' whenever Controller is.
                                Controller.Site.System.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT
                                Controller.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.UNSAVEDUNSENT)
                            End If
                    End Select
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sets each named mode to True.
        ''' The value of vals is ultimately the name of the property to be set.
        ''' </summary>
        Public Sub InitToTrue(ByVal ParamArray vals() As String)
            ' An empty ParamArray skips the loop. Entries that are Nothing or empty give Len 0 and
            ' are skipped, and names that match no case are ignored. For example, InitToTrue("
            ' ManualProgramMode ", "", "Foo") trims the first entry and sets only
            ' ManualProgramMode.
            If vals.Length > 0 Then

                For i As Int32 = 0 To vals.Length - 1
                    Dim str As String
                    str = vals(i)

                    If Len(str) > 0 Then
                        Select Case str.Trim
                            Case "MaintenanceRadioManualSingleStationMode"
                                ' This goes through the property setter rather than the field, so
                                ' it marks the object dirty unless a load is in progress.
                                MaintenanceRadioManualSingleStationMode = True
                            Case "MaintenanceRadioManualSSGMode"
                                MaintenanceRadioManualSSGMode = True

                            Case "ICRManualSingleStationMode"
                                ICRManualSingleStationMode = True

                            Case "ManualOneStationMode"
                                ManualOneStationMode = True

                            Case "ManualProgramMode"
                                ManualProgramMode = True

                            Case "ICRManualProgramMode"
                                ICRManualProgramMode = True

                            Case "CustomManualProgramMode"
                                CustomManualProgramMode = True

                        End Select
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sets each named mode to False.
        ''' The value of vals is ultimately the name of the property to be set.
        ''' </summary>
        Public Sub InitToFalse(ByVal ParamArray vals() As String)
            ' This mirrors InitToTrue, including trimming and silently ignoring unknown or empty
            ' names, but assigns False through each property setter.
            If vals.Length > 0 Then

                For i As Int32 = 0 To vals.Length - 1
                    Dim str As String
                    str = vals(i)

                    If Len(str) > 0 Then

                        Select Case str.Trim

                            Case "MaintenanceRadioManualSingleStationMode"
                                ' Because the property setter is used, clearing a mode outside a
                                ' load also passes UNSAVEDUNSENT up to the controller when one is
                                ' attached.
                                MaintenanceRadioManualSingleStationMode = False


                            Case "MaintenanceRadioManualSSGMode"
                                MaintenanceRadioManualSSGMode = False


                            Case "ICRManualSingleStationMode"
                                ICRManualSingleStationMode = False


                            Case "ManualOneStationMode"
                                ManualOneStationMode = False


                            Case "ManualProgramMode"
                                ManualProgramMode = False


                            Case "ICRManualProgramMode"
                                ICRManualProgramMode = False


                            Case "CustomManualProgramMode"
                                CustomManualProgramMode = False

                        End Select
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' A single Random is shared by all instances and locked on each use, because System.Random
        ''' is not safe for use by several threads at once.
        ''' </summary>
        Private Shared ReadOnly s_Rand As System.Random = New Random

        Public Sub New()
            Try
                Dim rand As System.Random = s_Rand
                SyncLock rand
                    ' Random.Next excludes its upper bound, so ID falls in 2000 to 99999. Nothing
                    ' checks it against other instances' IDs.
                    ID = rand.Next(2000, 100000)
                End SyncLock
            Catch ex As Exception

            End Try
        End Sub
        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        End Function

        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB

        End Function

    End Class
End Namespace
