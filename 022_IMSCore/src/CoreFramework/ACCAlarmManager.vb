' Stores controllers in a hashtable keyed by controller ID, one entry per ID, and switches off
' alarm ignoring on every controller added.
Imports System.Collections

Namespace CoreFramework
Public Class ACCAlarmManager
    Inherits System.Collections.DictionaryBase


    Public Sub Add(ByVal ctlr As IMSCore.CoreFramework.ACCController)

        If Not Me.InnerHashtable.Contains(ctlr.controllerID) Then
            ctlr.ModeAlarms.IgoreAlarms = False
            InnerHashtable.Add(ctlr.ControllerID, ctlr)

        Else
            ctlr.ModeAlarms.IgoreAlarms = False
            ' A repeated ID replaces the stored controller instead of throwing as Hashtable.Add
            ' would.
            InnerHashtable.Item(ctlr.controllerID) = ctlr
        End If


    End Sub


End Class
End Namespace
