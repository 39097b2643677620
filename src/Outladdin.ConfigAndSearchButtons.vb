Option Strict Off
Option Explicit On
Imports Extensibility
Imports Microsoft.Office
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.MsgBoxResult
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class Outladdin
	
	Public Sub objConfigButton_Click(ByRef CancelDefault As Boolean)
		'------------------------------------------------------
		' Read actual settings from obsalin.ini and call dialog
		'------------------------------------------------------
		
		If bDebugMode = True Then dfile.WriteLine("Show Dialog")
		' The settings are reloaded first so the dialog shows the current file contents, not
		' values cached earlier.
		Call ReadIni()
		' The dialog is modal, so this handler returns only after it is closed.
		ConfigFrm.ShowDialog()
	End Sub
	
	Public Sub objSearchButton_Click(ByRef CancelDefault As Boolean)
		'------------------------------------------------------
		' Start search for outlook mails
		' Start OBSALIN if previously stopped
		'------------------------------------------------------
		
		Dim Ret As Short
		Dim retval As Short
		Dim sActive As String
		Dim mask As Short
		Dim searchmask As String
		Dim opencmd As Short
		
		
		If bDebugMode = True Then dfile.WriteLine("Start Search")
		
		If bDebugMode = True Then dfile.WriteLine("Call function GetActiveOBSALIN")
		' GetActiveOBSALIN reports which archive client is running: 1 for ELOprofessional, 2 for
		' ELOoffice, 0 for none. Only 1 and 2 create myObsalin here.
		Ret = GetActiveOBSALIN
		'UPGRADE_NOTE: Object myObsalin may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		If bDebugMode = True Then dfile.WriteLine("Call function CreateObsalinObject")
		If Ret = 1 Then
			sActive = "ELOprofessional"
			'UPGRADE_WARNING: Couldn't resolve default property of object GetObsalinProgId(sActive). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			myObsalin = CreateObject(GetObsalinProgId(sActive), "")
			' ELOproduct records which client the connection was made to.
			ELOproduct = "ELOprofessional"
		End If
		If Ret = 2 Then
			sActive = "ELOoffice"
			'UPGRADE_WARNING: Couldn't resolve default property of object GetObsalinProgId(sActive). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			myObsalin = CreateObject(GetObsalinProgId(sActive), "")
			ELOproduct = "ELOoffice"
		End If
		' With no client running, the user is asked to start it and nothing further runs, so myObsalin
		' is never used in this case.
		If Ret = 0 Then
			retval = MsgBox(OL_StartOBSALIN, MsgBoxStyle.OkOnly, OL_ObsalinSearch)
			Exit Sub
		End If
		'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.EditDlgActive. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If myObsalin.EditDlgActive = 1 Then
			' While an edit dialog is open in the client, no search form is opened.
			MsgBox(sDlgActive, MsgBoxStyle.OkOnly, "OBSALIN")
			Exit Sub
		End If
		
		
		'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.QueryOption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		searchmask = myObsalin.QueryOption(3)
		' An empty query option means no search form is configured, so the form named "Email" is
		' looked up instead.
		If searchmask = "" Then
			If bDebugMode = True Then dfile.WriteLine("ObsalinMaskId=Search for Email mask")
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.LookupMaskName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If myObsalin.LookupMaskName("Email") >= 0 Then
				'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.LookupMaskName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				mask = myObsalin.LookupMaskName("Email")
			Else
				' A negative LookupMaskName result is taken as a missing "Email" form, and form 0
				' is used instead.
				mask = 0
			End If
		Else
			If bDebugMode = True Then dfile.WriteLine("OutlMask SearchMask= " & searchmask)
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.LookupMaskName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			mask = myObsalin.LookupMaskName(searchmask)
			' A configured form that is not found falls back to form 0, as above.
			If mask < 0 Then mask = 0
		End If
		
		'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.PrepareObject. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		myObsalin.PrepareObject(0, 0, mask)
		'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.DoEditObjectEx. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		opencmd = myObsalin.DoEditObjectEx(2, 0, 1)
		
		' DoEditObjectEx returns 2 to minimize the client and 1 to run the search. Any other value
		' only returns focus to the Outlook explorer.
		If opencmd = 2 Then
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.ObsalinWindow. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			myObsalin.ObsalinWindow("MINIMIZE")
		ElseIf opencmd = 1 Then
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.ObsalinWindow. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			myObsalin.ObsalinWindow("NORMAL")
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.BringToFront. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			myObsalin.BringToFront()
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.SelectView. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			myObsalin.SelectView(4)
			'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.DoSearch. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			retval = myObsalin.DoSearch
			
			' A result of 0 means no hits. The Outlook explorer is activated before the message is
			' shown.
			If retval = 0 Then
				'UPGRADE_WARNING: Couldn't resolve default property of object objOutlook.ActiveExplorer(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				objOutlook.ActiveExplorer().Activate()
				MsgBox(sNothingFound, MsgBoxStyle.OkOnly, "OBSALIN")
			End If
			
			
			' A result of -2 means the search timed out. Yes restores the client window and brings
			' it forward. No leaves it as it is.
			If retval = -2 Then
				'UPGRADE_WARNING: Couldn't resolve default property of object objOutlook.ActiveExplorer(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				objOutlook.ActiveExplorer().Activate()
				If MsgBox("TimeOut", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
					'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.ObsalinWindow. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					myObsalin.ObsalinWindow("NORMAL")
					'UPGRADE_WARNING: Couldn't resolve default property of object myObsalin.BringToFront. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					myObsalin.BringToFront()
				End If
			End If
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object objOutlook.ActiveExplorer. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			objOutlook.ActiveExplorer().Activate()
		End If
		
	End Sub
End Class
