' Sets up the settings user control once the designer has built its child controls. The
' constructor applies default settings and fonts, then routes commits from both PMV combo boxes to
' one handler. It then turns on double-buffered user painting and applies IMMS colouring to each
' direct child. Any exception during setup goes to the shared handler and does not escape the
' constructor.
Imports IMMSControlsSupport
Imports IMMSControlsSupport.Logger.cLogger
Imports IMMSControlsSupport.DataTypes
Imports System.Drawing.Image
Imports System.ComponentModel
Imports ControllerEmulation
Imports Infragistics.Win.UltraWinGrid
Imports System.Runtime.InteropServices

Partial Class ctlControllerSettings
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' This is created as a field, so it already exists when the constructor's Catch blocks use it.
    ''' </summary>
    Private _unexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlControllerSettings")

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            SetDefaultSettings()
            InitFonts()
            AddHandler CtlPMVSettings1.cboPMV1.SelectionChangeCommitted, AddressOf PMVSettingCommitted
            AddHandler CtlPMVSettings1.cboPMV2.SelectionChangeCommitted, AddressOf PMVSettingCommitted

            ' With this inner Try, a failure in styling or colouring is reported after the handler
            ' wiring above has already been done.
            Try

                Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
                Me.UpdateStyles()

                Dim ctl As Control
                ' Only direct children in Me.Controls are visited here.
                For Each ctl In Me.Controls
                    IMMSColorSupport(ctl)
                Next
            Catch ex As Exception
                _unexpectedExceptionHandler.HandleException(ex, False)
            End Try
        Catch ex As Exception
            _unexpectedExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only on an explicit Dispose, not from finalisation.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

End Class
