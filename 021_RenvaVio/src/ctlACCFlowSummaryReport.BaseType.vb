Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports IMMS.dac
Imports IMMS.FileTransferUtility
Imports GenericCommManager
Imports IMMS.FaultLogCodes
Imports IMMS.FaultLogs
Imports IMMS.NonOperatingFaultLogs

Partial Public Class ctlACCFlowSummaryReport
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "


#End Region

End Class
