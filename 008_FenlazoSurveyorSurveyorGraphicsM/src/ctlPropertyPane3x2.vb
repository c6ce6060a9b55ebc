' Shows up to six short lines of text about a selected graphic object on a pane of labels laid out
' in two rows. UpdateGrid picks a title, a rounded area and, for some kinds of object, a link line
' according to the object's runtime type. It then hands the list to the Messages property, which
' blanks every label and fills Prop1 to Prop6 in order. ClearLabelText walks the child control
' tree so that labels nested in containers are blanked too. OnResize keeps the two rows at equal
' height as the pane changes size.
Option Compare Text
Option Explicit On


Imports System.Windows.Forms

Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports L337Toolkit

Public Class ctlPropertyPane3x2
    Inherits System.Windows.Forms.UserControl

    Private objExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlPropertyPane3x3")

    Sub New()
        MyBase.New()
        InitializeComponent()
        Try
            'Start with the labels blanked by default.
            ClearLabelText(Me)
        Catch ex As Exception
            objExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Recurses into every child that is not a label, so labels inside panels or layout containers
    ''' at any depth are blanked; a label's own children are not visited.
    ''' </summary>
    Private Sub ClearLabelText(ByVal ctl As Control)
        Try
            Dim ctlChild As Control
            For Each ctlChild In ctl.Controls
                If TypeOf ctlChild Is Label Then
                    CType(ctlChild, Label).Text = ""
                Else
                    ClearLabelText(ctlChild)
                End If
            Next
        Catch ex As Exception

            objExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    Public Sub UpdateGrid(ByVal obj As SMGraphicObject)
        Try
            Dim sAreaMsg As String
            Dim arrTitle As New System.Collections.Generic.List(Of String)

            ' A missing object only blanks the labels; the Messages property is not set here.
            If obj Is Nothing Then
                ClearLabelText(Me)
                Exit Sub
            End If

            ' Path graphics are tested before shapes and block references, and within them
            ' boundaries before pipes, so the most specific title wins. A pipe that is none of the
            ' three listed kinds gets no title, which leaves the area as the first line.
            If TypeOf obj Is SMPathGraphic Then
                Dim sBoundaryName As String
                Dim strMessage As String
                If TypeOf obj Is SMBoundaryGraphic Then
                    'Get the boundary name.
                    sBoundaryName = DirectCast(obj, SMBoundaryGraphic).GetBoundaryName()
                    If Len(sBoundaryName) > 0 Then
                        arrTitle.Add(sBoundaryName)
                    Else
                        arrTitle.Add("Control Zone Boundary")
                    End If

                ElseIf TypeOf obj Is SMPipeGraphic Then
                    If TypeOf obj Is SMPipeMainlineGraphic Then
                        arrTitle.Add("Distribution Pipe: Diameter = " & CType(obj, SMPipeGraphic).Diameter)
                    ElseIf TypeOf obj Is SMPressurizedLateral Then
                        arrTitle.Add("Psi lateral: Diameter = " & CType(obj, SMPipeGraphic).Diameter)
                    ElseIf TypeOf obj Is SMNonPressurizedLateral Then
                        arrTitle.Add("Non-psi lateral: Diameter = " & CType(obj, SMPipeGraphic).Diameter)
                    End If
                Else
                    arrTitle.Add("Path Graphic")
                End If

                ' Path area comes from the object's own Area, while every other kind uses Width
                ' times Height; for example 3.456 by 2 gives 6.912, shown as 6.91.
                sAreaMsg = "Area: " & Math.Round(DirectCast(obj, SMPathGraphic).Area, 2)
                arrTitle.Add(sAreaMsg)
                strMessage = ""
                If Not obj.ClientObjectRef Is Nothing Then
                    strMessage = "Link: " & obj.ClientObjectRef.ToString
                    arrTitle.Add(strMessage)
                Else
                    arrTitle.Add("Link: <Not set>")
                End If


            ElseIf TypeOf obj Is SMShapeGraphic Then
                arrTitle.Add("Shape Graphic")
                sAreaMsg = "Area: " & Math.Round(obj.Width * obj.Height, 2)
                arrTitle.Add(sAreaMsg)

            ElseIf TypeOf obj Is SMBlockReference Then
                arrTitle.Add("Block Reference Graphic")
                sAreaMsg = "Area: " & Math.Round(obj.Width * obj.Height, 2)
                arrTitle.Add(sAreaMsg)
                ' Unlike path graphics, a block reference with no link adds no link line, so only
                ' two messages are shown.
                Dim sRelMsg As String = "Link "
                If Not obj.ClientObjectRef Is Nothing Then
                    sRelMsg = sRelMsg & ": " & obj.ClientObjectRef.ToString
                    arrTitle.Add((sRelMsg))
                End If
            Else
                arrTitle.Add("Unkown Graphic Object")
                sAreaMsg = "Area: " & Math.Round(obj.Width * obj.Height, 2)
                arrTitle.Add(sAreaMsg)
            End If
            Me.Messages = arrTitle.ToArray

        Catch ex As Exception
            objExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private arrMsgs() As String
    Public Property Messages() As String()
        Get
            Return arrMsgs
        End Get
        Set(ByVal Value As String())
            Try
                ' The array is stored before any checks, so the getter returns exactly what was
                ' set, including Nothing or an empty array.
                arrMsgs = Value
                If Value Is Nothing Then
                    ClearLabelText(Me)
                    Exit Property
                End If

                'Blank the labels so that text of a previous object does not linger.
                ClearLabelText(Me)

                Dim intCount As Integer
                Dim strMsg As String
                ' An empty array has an upper bound of -1, so all labels stay blank.
                If Value.GetUpperBound(0) < 0 Then Exit Property

                ' Messages past the sixth are kept in the stored array but are not displayed.
                For Each strMsg In Value
                    If intCount = 0 Then
                        Me.Prop1.Text = strMsg
                    ElseIf intCount = 1 Then
                        Me.Prop2.Text = strMsg
                    ElseIf intCount = 2 Then
                        Me.Prop3.Text = strMsg
                    ElseIf intCount = 3 Then
                        Me.Prop4.Text = strMsg
                    ElseIf intCount = 4 Then
                        Me.Prop5.Text = strMsg
                    ElseIf intCount = 5 Then
                        Me.Prop6.Text = strMsg
                    End If
                    intCount += 1

                Next
            Catch ex As Exception
                objExceptionHandler.HandleException(ex, True)
            End Try
            
        End Set
    End Property

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        Try
            ' Halving and then subtracting one leaves a pixel spare for each row. A height of 101
            ' gives 50.5, which the conversion rounds to even as 50, so both rows become 49.
            Me.Row1.Height = CType(Me.Height * 0.5, Integer) - 1
            Me.Row2.Height = Me.Row1.Height
        Catch ex As Exception
            objExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


End Class
