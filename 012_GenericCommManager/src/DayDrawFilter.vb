' Recolors Infragistics schedule day cells and day-view time slots according to whether the
' supplied data source holds a report for that date. GetPhasesToFilter asks for the before-draw
' phase only on month, week and day-view day elements. DrawElement then resolves the element's
' date through GetDate and passes it, with the stored data source, to InitAppearance.
' InitAppearance changes the appearance data and may paint a report icon. The data source is
' either a CommTransmissionReports object or a DataTable, whose table name chooses the date column
' searched, and time slots use IsWorkingHour for their non-report background.
Imports System.Drawing
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinSchedule
Imports Infragistics.Shared
Imports mdlDeclarations
Imports System.Data
Imports L337Toolkit

Public Class DayDrawFilter
	Implements IUIElementDrawFilter

	''' <summary>
	''' Set once in the constructor and handed to InitAppearance on every draw; any other type, or
	''' Nothing, means no day is marked as having a report.
	''' </summary>
	Private _dataSource As Object
	''' <summary>
	''' Only the constructor routes exceptions to this handler; exceptions raised while drawing are
	''' not caught in this class.
	''' </summary>
	Private _ex As New UnexpectedExceptionHandler("WinScheduleDrawFilter")

	Public Sub New(ByVal ds As Object)
		Try
			_dataSource = ds
		Catch ex As Exception
			_ex.HandleException(ex, True)
		End Try
	End Sub

	''' <summary>
	''' Six element types get BeforeDrawElement, so the control calls DrawElement for them before
	''' painting; every other element gets None and is drawn untouched.
	''' </summary>
	Public Function GetPhasesToFilter(ByRef drawParams As Infragistics.Win.UIElementDrawParams) As Infragistics.Win.DrawPhase Implements Infragistics.Win.IUIElementDrawFilter.GetPhasesToFilter
		'return the draw phases of interest
		If TypeOf drawParams.Element Is UltraWinSchedule.MonthViewMulti.DayUIElement OrElse _
		 TypeOf drawParams.Element Is UltraWinSchedule.MonthViewSingle.DayNumberUIElement OrElse _
		 TypeOf drawParams.Element Is UltraWinSchedule.WeekView.DayNumberUIElement OrElse _
		 TypeOf drawParams.Element Is UltraWinSchedule.MonthViewSingle.DayUIElement OrElse _
		 TypeOf drawParams.Element Is UltraWinSchedule.WeekView.DayUIElement OrElse _
		 TypeOf drawParams.Element Is UltraWinSchedule.DayView.TimeSlotUIElement Then
			Return Infragistics.Win.DrawPhase.BeforeDrawElement
		Else
			Return Infragistics.Win.DrawPhase.None
		End If
	End Function

	Public Function DrawElement(ByVal drawPhase As Infragistics.Win.DrawPhase, ByRef drawParams As Infragistics.Win.UIElementDrawParams) As Boolean Implements Infragistics.Win.IUIElementDrawFilter.DrawElement
		' Each filtered element type has a case in GetDate, so the MinValue fallback is not
		' reached for them.
		Dim reportDT As Date = GetDate(drawParams.Element)

		InitAppearance(drawParams, reportDT, _dataSource)

		' Returning False lets the control carry on with its default drawing, which now uses the
		' altered appearance data.
		Return False
	End Function

	''' <summary>
	''' The time-slot branch returns before the day-cell logic, so each branch runs its own report
	''' lookup and the two sets of colour rules never mix.
	''' </summary>
	Private Shared Sub InitAppearance( _
	  ByRef drawParams As Infragistics.Win.UIElementDrawParams, _
	  ByVal dt As Date, _
	  ByVal dataSource As Object)
		'init the apperance for a given day element
		Dim borderColor As Color
		' An RoyalBlue tint at alpha 80 of 255 marks days with a report, shared by time slots and
		' unselected day cells.
		Dim hasReportBGColor As Color = color.FromArgb(80, color.RoyalBlue)

		If TypeOf drawParams.Element Is UltraWinSchedule.DayView.TimeSlotUIElement Then
			'if the element is timeslot in the day view, init the working-hour background
			Dim tsElem As UltraWinSchedule.DayView.TimeSlotUIElement = drawParams.Element
			' The TimeSlot context gives access to the day view's calendar info, whose per-weekday
			' working hours decide the background when no report exists.
			Dim TimeSlot As UltraWinSchedule.TimeSlot = tsElem.GetContext(GetType(UltraWinSchedule.TimeSlot), True)
			Dim calInfo As UltraWinSchedule.UltraCalendarInfo = TimeSlot.DayView.CalendarInfo
			Dim bHasReport As Boolean = False

			If dataSource Is Nothing = False Then
				' For a time slot, dt carries the slot start time, so HasReportForDate receives a
				' full date and time here, not just a day.
				If TypeOf dataSource Is CommTransmissionReports Then
					If CommTransmissionReports.HasReportForDate(dt, dataSource) Then
						bHasReport = True
					End If
				ElseIf TypeOf dataSource Is DataTable Then

					Dim dtNext As DataTable = dataSource
					' The table name picks the date column: ACCFlowDetailPoints filters on
					' ReportDate and the two other known tables on CommDate; an unknown table name
					' leaves the slot without a report.
					If dtNext.TableName = "ACCFlowDetailPoints" Then

						Dim drs As DataRow()
						drs = dtNext.Select("ReportDate = '" & dt & "'")
						If drs.Length > 0 Then
							bHasReport = True
						End If
					ElseIf dtNext.TableName = "ACCControllerLevelFlowHistories" Then

						Dim drs As DataRow()
						drs = dtNext.Select("CommDate = '" & dt & "'")
						If drs.Length > 0 Then
							bHasReport = True
						End If
					ElseIf dtNext.TableName = "ACCFlowTotals" Then

						Dim drs As DataRow()
						drs = dtNext.Select("CommDate = '" & dt & "'")
						If drs.Length > 0 Then
							bHasReport = True
						End If
					End If
				End If
			End If

			' Report colours take precedence over selection: a selected slot with a report keeps
			' the blue tint and dark blue text.
			If bHasReport Then
				drawParams.AppearanceData.ForeColor = Color.DarkBlue
				drawParams.AppearanceData.BackColor = hasReportBGColor

				If tsElem.SelectableItem Is Nothing = False AndAlso _
				 tsElem.SelectableItem.IsSelected Then
					Return
				End If
			Else
				'if this element is selected, use the selection appearance
				If tsElem.SelectableItem Is Nothing = False AndAlso _
				 tsElem.SelectableItem.IsSelected Then
					' Selected slots without a report use the system highlight colour at alpha 200
					' instead of the working-hour colours.
					drawParams.AppearanceData.BackColor = Color.FromArgb(200, SystemColors.Highlight)
					Return
				ElseIf IsWorkingHour(dt, calInfo) Then
					drawParams.AppearanceData.BackColor = Color.AntiqueWhite
				Else
					drawParams.AppearanceData.BackColor = Color.Bisque
				End If
			End If

			Return
		End If

		Dim element As UIElement = drawParams.Element

		Dim hasReport As Boolean = False

		' Day cells repeat the same lookup. borderColor records which kind of source was used:
		' Navy for CommTransmissionReports and RoyalBlue for any DataTable. It stays unset for any
		' other source.
		If dataSource Is Nothing = False Then
			If TypeOf dataSource Is CommTransmissionReports Then
				If CommTransmissionReports.HasReportForDate(dt, dataSource) Then
					hasReport = True
				End If
				borderColor = Color.Navy
			ElseIf TypeOf dataSource Is DataTable Then

				Dim dtNext As DataTable = dataSource
				If dtNext.TableName = "ACCFlowDetailPoints" Then

					Dim drs As DataRow()
					drs = dtNext.Select("ReportDate = '" & dt & "'")
					If drs.Length > 0 Then
						hasReport = True
					End If
				ElseIf dtNext.TableName = "ACCControllerLevelFlowHistories" Then

					Dim drs As DataRow()
					drs = dtNext.Select("CommDate = '" & dt & "'")
					If drs.Length > 0 Then
						hasReport = True
					End If
				ElseIf dtNext.TableName = "ACCFlowTotals" Then

					Dim drs As DataRow()
					drs = dtNext.Select("CommDate = '" & dt & "'")
					If drs.Length > 0 Then
						hasReport = True
					End If
				End If

				borderColor = Color.RoyalBlue

			End If

		End If

		' Only the day-number parts of single-month and week views, plus multi-month day cells,
		' take the selected styling; other selected day cells fall through to the normal branch.
		Dim bIsDayNumberElement As Boolean = (TypeOf element Is UltraWinSchedule.MonthViewSingle.DayNumberUIElement OrElse _
		 TypeOf element Is UltraWinSchedule.WeekView.DayNumberUIElement)
		' Shading alternates by month parity relative to today: with today in March (odd), April
		' days (even) count as different and get GhostWhite, while February and May days get
		' White.
		Dim bIsDifferentMonth As Boolean = ((dt.Month Mod 2) <> (Date.Today.Month Mod 2))
		Dim se As ISelectableItem = drawParams.Element.SelectableItem
		'if this element is selected, use the selection appearance
		If se Is Nothing = False AndAlso _
		 se.IsSelected AndAlso _
		 (bIsDayNumberElement OrElse TypeOf element Is UltraWinSchedule.MonthViewMulti.DayUIElement) Then
			' Selected days with a report get a stronger green at alpha 150, the source's border
			' colour and the report icon.
			If hasReport Then
				drawParams.AppearanceData.FontData.Bold = DefaultableBoolean.True
				drawParams.AppearanceData.ForeColor = Color.DarkBlue
				drawParams.AppearanceData.BackColor = Color.FromArgb(150, Color.ForestGreen)

				drawParams.AppearanceData.BorderColor = borderColor

				Dim rctTopLeft As Rectangle = element.Rect

				Dim pntTopLeft As Point = rctTopLeft.Location

				' The icon is drawn 14 by 14 pixels, one pixel in from the element's top-left
				' corner.
				pntTopLeft.Offset(1, 1)

				' The icon and its bitmap are created and disposed again on every draw of a report
				' day.
				Using ico As Icon = My.Resources.hasreport, bmp As Bitmap = ico.ToBitmap()
					drawParams.Graphics.DrawImage(bmp, _
												  New Rectangle(pntTopLeft.X, pntTopLeft.Y, 14, 14))
				End Using
			Else
				drawParams.AppearanceData.FontData.Bold = DefaultableBoolean.True
				drawParams.AppearanceData.ForeColor = Color.DarkGreen
				' Selected days without a report stay bold but use a lighter green at alpha 115
				' with dark green text.
				drawParams.AppearanceData.BackColor = Color.FromArgb(115, Color.ForestGreen)
			End If
		Else
			If hasReport Then
				drawParams.AppearanceData.FontData.Bold = DefaultableBoolean.True
				drawParams.AppearanceData.ForeColor = Color.DarkBlue
				drawParams.AppearanceData.BackColor = hasReportBGColor
				drawParams.AppearanceData.BorderColor = borderColor

				Dim rctTopLeft As Rectangle = element.Rect
				Dim pntTopLeft As Point = rctTopLeft.Location
				pntTopLeft.Offset(1, 1)
				Using ico As Icon = My.Resources.hasreport, bmp As Bitmap = ico.ToBitmap()
					drawParams.Graphics.DrawImage(bmp, _
												  New Rectangle(pntTopLeft.X, pntTopLeft.Y, 14, 14))
				End Using
			Else
				' Plain days are drawn non-bold in Sienna, on the month-parity background.
				drawParams.AppearanceData.FontData.Bold = DefaultableBoolean.False
				drawParams.AppearanceData.ForeColor = Color.Sienna
				drawParams.AppearanceData.FontData.Bold = DefaultableBoolean.False

				If bIsDifferentMonth Then
					drawParams.AppearanceData.BackColor = Color.GhostWhite
				Else
					drawParams.AppearanceData.BackColor = Color.White
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Both bounds are inclusive: with work hours 08:00 to 12:00, a 12:00 slot returns True and a
	''' 12:30 slot returns False, while non-work days return False at any time.
	''' </summary>
	Private Shared Function IsWorkingHour(ByVal dt As Date, ByVal calInfo As UltraWinSchedule.UltraCalendarInfo) As Boolean
		'determine if a date is a working hour date based on calInfo 
		Dim DayOfWeek As UltraWinSchedule.DayOfWeek = calInfo.DaysOfWeek(dt.DayOfWeek)

		'first check if this is a working day
		If DayOfWeek.IsWorkDay = False Then
			Return False
		End If

		'check with working hours. note: in day view, the tme is displayed only after the 
		'start time of the timeslot, so it's a little different than other calendar views.
		'e.g. for a work hour start at 8 end at 12, in day view, only the slot from 8-9
		'to 12-13 will have work-hour background, but in week view, the slots from 7-8 to 
		'11-12 will have work-hour background.
		If dt.TimeOfDay < DayOfWeek.WorkDayStartTime.TimeOfDay OrElse _
		 dt.TimeOfDay > DayOfWeek.WorkDayEndTime.TimeOfDay Then
			Return False
		End If

		Return True
	End Function

	Private Shared Function GetDate(ByVal element As Infragistics.Win.UIElement) As Date
		'get the date of a given element. If the elemnt is not a day-specific element,
		'return MinValue
		If TypeOf element Is UltraWinSchedule.MonthViewMulti.DayUIElement Then
			Return DirectCast(element, UltraWinSchedule.MonthViewMulti.DayUIElement).Date
		ElseIf TypeOf element Is UltraWinSchedule.MonthViewSingle.DayNumberUIElement Then
			' Day-number elements hold no date of their own, so it is read from the enclosing day
			' element of the same view.
			Return DirectCast(element.GetAncestor(GetType(UltraWinSchedule.MonthViewSingle.DayUIElement)), UltraWinSchedule.MonthViewSingle.DayUIElement).Date
		ElseIf TypeOf element Is UltraWinSchedule.MonthViewSingle.DayUIElement Then
			Return DirectCast(element, UltraWinSchedule.MonthViewSingle.DayUIElement).Date
		ElseIf TypeOf element Is UltraWinSchedule.WeekView.DayNumberUIElement Then
			Return DirectCast(element.GetAncestor(GetType(UltraWinSchedule.WeekView.DayUIElement)), UltraWinSchedule.WeekView.DayUIElement).Date
		ElseIf TypeOf element Is UltraWinSchedule.WeekView.DayUIElement Then
			Return DirectCast(element, UltraWinSchedule.WeekView.DayUIElement).Date
		ElseIf TypeOf element Is UltraWinSchedule.DayView.TimeSlotUIElement Then
			'for day view, date comes from the context plus timeslot start time
			Dim tsElem As UltraWinSchedule.DayView.TimeSlotUIElement = element
			Dim ts As UltraWinSchedule.TimeSlot = tsElem.GetContext(GetType(UltraWinSchedule.TimeSlot), True)
			' The slot's parent supplies the column date and the slot supplies its start time; a
			' column dated the 5th with a slot starting at 09:30 yields the 5th at 09:30.
			Dim dtRuler As Date = tsElem.Parent.GetContext(GetType(Date), True)
			Dim timeRuler As Date = ts.StartTime

			Return dtRuler.Date.Add(timeRuler.TimeOfDay)
		End If

		Return Date.MinValue
	End Function

End Class
