Option Explicit On

Imports System.Security
Imports System.Security.Cryptography
Imports System.Xml.XPath
Imports Infragistics.Win.UltraWinGrid

Imports DraraRen
Imports SMGraphicObjects
Imports RenvaVio
Imports ValviRex

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form
    Implements ValviRex.mdlDeclarations.ITimerOwner
    Implements GenericCommManager.mdlDeclarations.IMainForm

#Region " Windows Form Designer generated code "

#End Region

End Class
