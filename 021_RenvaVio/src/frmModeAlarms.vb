' Shows a controller's mode alarms as two lists of name/TRUE/FALSE rows, and closes itself when
' communications come back on. Setting Controller hooks this form to the system of the
' controller's site and rebuilds both lists by reflecting over the properties of the ModeAlarms
' object. Option Compare Text makes the Like "*Decoder*" filter case-insensitive. Disposing the
' form releases the system reference, so its CommStatusChange event stops reaching this form.
Option Compare Text

Imports System.Windows.Forms
Imports IMSCore
Imports IMSCore.CoreFramework
Imports L337Toolkit
Imports IMSCore.IMMSEnums
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports System.Reflection

Public Class frmModeAlarms

#Region "AUTOMATIC INITIALIZERS"
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmModeAlarms")
    ''' <summary>
    ''' WithEvents binding: whatever system is assigned here raises CommStatusChange into this form.
    ''' </summary>
    Private WithEvents _sys As IMMSSystem
#End Region



#Region "PUBLIC INTERFACE"

    Private prCtrlr As ACCController


    ''' <summary>
    ''' Gets or sets the controller to display mode alarms for.
    ''' </summary>
    Public Property Controller() As ACCController
        Get
            Return prCtrlr
        End Get
        Set(ByVal Value As ACCController)
            ' The field is stored before the grid is rebuilt because InitializeGrid reads it back
            ' through the Controller property.
            prCtrlr = Value
            '  initialize the grid
            If Value IsNot Nothing Then _sys = Value.Site.System Else _sys = Nothing
            InitializeGrid()
        End Set
    End Property

    Private prsite As SiteACC

    Public Property ActiveSite() As SiteACC
        Get
            Return prsite
        End Get
        Set(ByVal Value As SiteACC)
            prsite = Value
        End Set
    End Property

#Region "Logic"


    ''' <summary>
    ''' Splits the reflected alarm properties between the two lists by position. For 7 properties
    ''' the midpoint is 3.5, so indices 0–3 go left and 4–6 go right; for 6 the midpoint is 3, so
    ''' 0–3 go left and 4–5 go right.
    ''' </summary>
    Private Sub InitializeGrid()
        Try
            '  clear the listviews
            lvwLeft.Items.Clear()
            lvwRight.Items.Clear()
            ' Both lists are cleared before this check, so a Nothing controller leaves them empty.
            ' The controller label keeps its old text.
            If Controller Is Nothing Then Exit Sub
            '  set the controller label
            lblController.Text = Controller.FullName

            '  load the lists with the controller's mode alarms
            If Not Controller.ModeAlarms Is Nothing Then
                Dim prop As PropertyInfo
                Dim props As PropertyInfo()
                Dim field As String
                Dim fieldValueObject As Object
                Dim fieldValue As String
                Dim vValue As Object
                Dim lvItem As ListViewItem
                Dim i As Integer

                ' Each pass walks this same array, so the two position tests divide one ordering
                ' between the lists.
                props = Controller.ModeAlarms.GetType().GetProperties
                For Each prop In props
                    field = prop.Name
                    ' The row caption is the property name as spaced by this helper, and the
                    ' Decoder filter below matches against that caption.
                    field = AccServerCore.AccCoreFramework.StringTools.InsertSpaceBeforeCaps(field)
                    If Controller.IsETConnected = False Then
                    End If
                    fieldValueObject = prop.GetValue(Controller.ModeAlarms, Nothing)
                    fieldValue = IIf(fieldValueObject = True, "TRUE", "FALSE")
                    lvItem = New ListViewItem(field)
                    lvItem.SubItems.Add(fieldValue)
                    If lvItem IsNot Nothing Then
                        If fieldValue = "TRUE" Then
                            ' Image 4 marks a TRUE row and image 3 a FALSE row.
                            lvItem.ImageIndex = 4
                        Else
                            lvItem.ImageIndex = 3
                        End If
                        ' Division with / is floating point here, so with an odd count the middle
                        ' property lands on the left.
                        If i <= props.Length / 2 Then
                            If Controller.ControllerType = ControllerType_e.ACCDecoder Then
                                ' For decoder controllers, any row whose caption contains
                                ' "Decoder" in any case is left out of the list.
                                If lvItem.Text Like "*Decoder*" Then
                                Else
                                    lvwLeft.Items.Add(lvItem)
                                End If
                            Else
                                lvwLeft.Items.Add(lvItem)

                            End If

                        End If
                    End If
                    i += 1
                Next
                ' The index is reset so the second pass uses the same positions as the first and
                ' adds only the rows the first pass skipped.
                i = 0
                For Each prop In props
                    field = prop.Name
                    field = AccServerCore.AccCoreFramework.StringTools.InsertSpaceBeforeCaps(field)
                    vValue = prop.GetValue(Controller.ModeAlarms, Nothing)
                    fieldValue = IIf(vValue = True, "TRUE", "FALSE")
                    lvItem = New ListViewItem(field)
                    lvItem.SubItems.Add(fieldValue)
                    If Not lvItem Is Nothing Then
                        If fieldValue = "TRUE" Then
                            lvItem.ImageIndex = 4
                        Else
                            lvItem.ImageIndex = 3
                        End If
                        If i > props.Length / 2 Then
                            If Controller.ControllerType = ControllerType_e.ACCDecoder Then
                                If lvItem.Text Like "*Decoder*" Then
                                Else
                                    lvwRight.Items.Add(lvItem)
                                End If
                            Else
                                lvwRight.Items.Add(lvItem)

                            End If

                        End If
                    End If
                    i += 1
                Next

                'Set the time taken from the last comm status snapshot
                If Controller.LastComStatusSnapshot IsNot Nothing Then
                    ' This label is set only when a snapshot exists; otherwise it keeps its
                    ' previous text.
                    lblTimeTakenValue.Text = Controller.LastComStatusSnapshot.LastCommTime
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


#End Region

#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmInterfaceCards_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Focus goes to the cancel button so the form opens with it selected.
            btnCancel.Focus()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _sys_CommStatusChange(ByVal sender As Object, ByVal CommOn As Boolean) Handles _sys.CommStatusChange
        Try
            ' The form closes once communications are reported on. PerformClick sends that through
            ' the cancel button's Click handler.
            If CommOn = True Then
                btnCancel.PerformClick()
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmModeAlarms_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Setting the WithEvents field to Nothing removes the CommStatusChange handler from the
        ' system it was attached to.
        _sys = Nothing
    End Sub

End Class
