''' <summary>
''' The helpers of IMMSControlsSupport that the screens call on each of their child controls.
''' </summary>
Partial Public Module IMMSControlsSupport

    ''' <summary>Turns on double buffering for one control (a protected property, so set by reflection).</summary>
    Public Sub SetDoubleBuffer(ByVal ctl As Control)
        GetType(Control).GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(ctl, True, Nothing)
    End Sub

    ''' <summary>Numbers the tab order of a container's children top to bottom, then left to right.</summary>
    Public Sub FixTabOrder(ByVal container As Control)
        Dim children As New List(Of Control)
        For Each c As Control In container.Controls
            children.Add(c)
        Next
        children.Sort(Function(a, b) If(a.Top = b.Top, a.Left.CompareTo(b.Left), a.Top.CompareTo(b.Top)))
        For i As Integer = 0 To children.Count - 1
            children(i).TabIndex = i
        Next
    End Sub

    ''' <summary>Centres the text of each label of a panel in the label, which stays where the layout put it.</summary>
    Public Sub CenterLabel(ByVal container As Control)
        For Each c As Control In container.Controls
            If TypeOf c Is Label Then DirectCast(c, Label).TextAlign = ContentAlignment.MiddleCenter
        Next
    End Sub

    ''' <summary>
    ''' Meant to turn off the tooltips of a control that don't meet the screen's rules. The screens'
    ''' controls carry no such tooltips here, so there is nothing to turn off.
    ''' </summary>
    Public Sub SetDocClassTT(ByVal ctl As Control)
    End Sub

End Module
