' Shows an emulator's data one day at a time. The constructor or the Emulator setter stores the
' emulator, gives its Controller to the items column, and fills the day list from
' BandCollectionsByDay. On Load the first day is selected, which raises the selection handler that
' sends the emulator and day number to EmuDisplay1.PopulateDatabase. Exceptions are passed to a
' shared handler rather than propagated.
Imports L337Toolkit
Imports System.Data.SqlClient
Imports L337Toolkit.StringHelper
Imports System.Drawing.Printing

Public Class frmEmuDisplay

	Public Sub New(ByVal emu As Emulator)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            ' The field is set directly, so PopulateControls runs once below instead of also
            ' through the property setter.
            mEmulator = emu
            Me.EmuDisplayItemsColumn1.Controller = emu.Controller

            PopulateControls()
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    Private mExceptionHandler As New UnexpectedExceptionHandler("frmEmuDisplay")
    Private mEmulator As Emulator
    Public Property Emulator() As Emulator
        Get
            Return mEmulator
        End Get
        Set(ByVal Value As Emulator)
            mEmulator = Value
            PopulateControls()
            Me.EmuDisplayItemsColumn1.Controller = mEmulator.Controller
        End Set
    End Property

    Private Sub PopulateControls()
        Try
            If Emulator Is Nothing Then
                Exit Sub
            End If

            cboDays.Items.Clear()
            Dim i As Integer
            ' Day numbers start at 1, so three day collections give the items 1, 2 and 3.
            If Emulator.BandCollectionsByDay.Count > 0 Then
                For i = 1 To Emulator.BandCollectionsByDay.Count
                    cboDays.Items.Add(i)
                Next
            End If

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    Private Sub cboDays_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDays.SelectedIndexChanged
        Try
            ' Nothing is selected after the list is cleared or before Load picks a day.
            If cboDays.SelectedItem Is Nothing Then
                Exit Sub
            End If

            Dim selectedDay As Integer
            ' Items were added as Integer, so this unboxes the day number.
            selectedDay = CType(cboDays.SelectedItem, Integer)

            EmuDisplay1.PopulateDatabase(Emulator, selectedDay)

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    Private Sub frmEmuDisplay_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' This selection raises SelectedIndexChanged, so day 1 loads when the form opens.
            If cboDays.Items.Count > 0 Then cboDays.SelectedIndex = 0
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub frmEmuDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, False)
        End Try
    End Sub

End Class
