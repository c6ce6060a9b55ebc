' Designer-side half of the ctlETandRainValues user control: it releases the designer component
' container on disposal and declares the control's events and private fields, and Option Compare
' Text makes string comparisons in this file case-insensitive.
Option Compare Text

Imports IMSCore.CoreFramework
Imports IMSCore.Military.Heiarchy.Military
Imports IMSCore.Utility
Imports IMSCore.DataLayer
Imports IMSCore.DataLayer.DataAccessLayer
Imports IMSCore.DataLayer.Interfaces
Imports IMSCore.Interfaces
Imports Infragistics.Win.UltraWinGrid
Imports ControllerEmulation
Imports System.Math
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ctlETandRainValues
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal and only if the designer created a
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base control is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

#Region "Private Member Variables"

    Public Event EditPlants As EditPlantsEventHandler
    Public Event UpdateUI As UpdateUIEventHandler
    Public Event ConfigureColumns As ConfigureColumnsEventHandler
    Private _formLoaded As Boolean
    ''' <summary>
    ''' Created with the control's name when each instance is constructed.
    ''' </summary>
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlETandRainValues")
    Private _frmETSources As frmETSources
    Private _frmETManIrrRules As frmETManIrrRules

#End Region
End Class
