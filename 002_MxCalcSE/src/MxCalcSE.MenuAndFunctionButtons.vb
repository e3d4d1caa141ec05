' Routes keypad input into whichever entry box has focus, and builds and dispatches the pop-up
' menu and the picture-button keypads. Create_Panel must run before Load_buttons, because it
' creates the 23 menu buttons that Load_buttons places and skins, and it wires each of them to
' Menu_Click. Menu_Click picks an action from the clicked button's Text ("Menu_n"). When it
' switches category or opens another screen, it then saves and reloads the per-category data. The
' layout routines choose image files by Curr_Skin and give each button a piece of the skin bitmap
' cut at image coordinates. In the function-button routines those image coordinates are tracked
' apart from the placement.
Option Strict Off
Option Explicit On

Imports C1.CF.C1FlexGrid
Imports drawing = System.Drawing
Imports System.Data.OleDb
Imports Nini.Config
Imports NiniCfg = Nini.Config
Imports System.Data

Partial Public Class MxCalcSE
	Inherits System.Windows.Forms.Form
	
#Region "Math"
	
	''' <summary>
	''' Inserts a key's text at the caret of the focused box; the two converter boxes accept only
	''' digits, the decimal separator and the four operators, and drop any other key.
	''' </summary>
	Sub Set_TextValue(ByVal btn_text As String)
		If txt_From.Focused = True Then
			
			' InStr is 1-based, so it equals SelectionStart only when the caret sits right after
			' the first "E". A digit typed there gets an explicit sign, e.g. "1.5E" then "3" gives
			' "1.5E+3".
			If InStr(txt_From.Text, "E") = txt_From.SelectionStart And txt_From.SelectionStart > 0 And IsNumeric(btn_text) = True Then
				txt_From.SelectedText = "+" & btn_text
			Else
				If IsNumeric(btn_text) = True Or btn_text = decimalSeparator Or btn_text = "+" Or btn_text = "-" Or btn_text = "/" Or btn_text = "*" Then
					txt_From.SelectedText = btn_text
				End If
			End If
		ElseIf txt_To.Focused = True Then
			If InStr(txt_To.Text, "E") = txt_To.SelectionStart And txt_To.SelectionStart > 0 And IsNumeric(btn_text) = True Then
				txt_To.SelectedText = "+" & btn_text
			Else
				If IsNumeric(btn_text) = True Or btn_text = decimalSeparator Or btn_text = "+" Or btn_text = "-" Or btn_text = "/" Or btn_text = "*" Then
					txt_To.SelectedText = btn_text
				End If
			End If
		Else
		
			If txtVal.Focused = False Then
				txt_focus()
			End If
			' Searching from SelectionStart-1 and adding 1 tests whether the character just before
			' the caret is "E". The SelectionStart>0 check comes first under AndAlso, so the start
			' index is never negative.
			If txtVal.SelectionStart > 0 AndAlso txtVal.Text.IndexOf("E", (txtVal.SelectionStart) - 1) + 1 = txtVal.SelectionStart AndAlso IsNumeric(btn_text) = True Then
				txtVal.SelectedText = "+" & btn_text
			Else
				' Category 13 is the one Menu_16 selects. Here the decimal separator and "¸" are
				' refused, and digits are filtered by tbase. Any tbase value outside 0–3 inserts
				' nothing.
				If Category = 13 Then
					If btn_text = decimalSeparator Or btn_text = "¸" Then
						Exit Sub
					Else
						Select Case tbase
							Case 0, 2
								txtVal.SelectedText = btn_text
							' Only the digits 0 and 1 pass; non-numeric keys such as operators are
							' still inserted.
							Case 1
								If IsNumeric(btn_text) = True Then
									If btn_text = "0" Or btn_text = "1" Then
										txtVal.SelectedText = btn_text
									End If
								Else
									txtVal.SelectedText = btn_text
								End If
							' Every key except 8 and 9 is inserted, including non-numeric ones.
							Case 3
								If btn_text <> "8" And btn_text <> "9" Then
									txtVal.SelectedText = btn_text
								End If
						End Select
					End If
				Else
					txtVal.SelectedText = btn_text
					' In all other categories the text is inserted unfiltered and the tip display
					' is refreshed.
					Show_Tip()
				End If
			End If
		End If
	End Sub
#End Region
#Region "Menu"
	
	Sub Load_Images()
		Try
			' Orientation is taken from the primary screen: wider than tall means landscape. Any
			' exception from either layout is swallowed.
			If Screen.PrimaryScreen.Bounds.Width > Screen.PrimaryScreen.Bounds.Height Then
				Landscape()
			Else
				Potrait()
			End If
		Catch ex As Exception
			
		End Try
		
	End Sub
	
	''do not translate the menu buttons 
	
	Sub Create_Panel()
		' Creates the hidden menu panel and 23 picture buttons (ReDim 22 gives indexes 0–22). All
		' buttons share Menu_Click, which tells them apart only by Text, so Load_buttons must set
		' Text before a click can do anything.
		Dim i As Integer
		Panel_Menu = New Panel
		Panel_Menu.Bounds = New Rectangle(1, 2, 230, 200)
		Me.Controls.Add(Panel_Menu)
		Panel_Menu.BringToFront()
		ReDim Menubtn(22)
		For i = 0 To 22
			Menubtn(i) = New PictureButton
			Panel_Menu.Controls.Add(Menubtn(i))
			AddHandler Menubtn(i).Click, AddressOf Menu_Click
		Next i
		
		txt_flexEdit = New TextBox
		txt_flexEdit.Parent = PnlStatistics
		txt_flexEdit.Visible = False
		Panel_Menu.Visible = False
		bool_MenuPnl = True
	End Sub
	
	Sub Load_buttons()
		Dim i, x, y As Integer
		Dim bmp, bmp1 As Bitmap
		Dim str As String
		
		' Only skins 0 and 1 load images; any other value leaves both bitmaps Nothing.
		If Curr_Skin = 0 Then
			bmp = New Bitmap(AppPath() & "/Menu.gif")
			bmp1 = New Bitmap(AppPath() & "/Menu_Pressed.gif")
		ElseIf Curr_Skin = 1 Then
			bmp = New Bitmap(AppPath() & "/Menu1.gif")
			bmp1 = New Bitmap(AppPath() & "/Menu_Pressed1.gif")
		End If
			
			
		int_Height = 50
		int_Width = 77
		x = 0 : y = 0
		str = "Menu_"
		' First page, buttons 0–8, three per row: x runs 0, 77, 154, then 231 exceeds 230 and
		' wraps, giving rows at y 0, 50 and 100.
		For i = 0 To 8
			If x > 230 Then
				x = 0
				y = y + 50
			End If
			Menubtn(i).Visible = True
			Menubtn(i).Text = str & CStr(i)
			Menubtn(i).Bounds = New Rectangle(x, y, int_Width, int_Height)
			Menubtn(i).ForeColor = Color.Black
			Menubtn(i).BackgroundImage = Copy(bmp, x, y)
			Menubtn(i).PressedImage = Copy(bmp1, x, y)
			x = x + 77
		Next i
		
		int_Height = 50
		int_Width = 36
		x = 0 : y = 150
		' Bottom row, shared by both pages. At i=11 the loop variable is bumped to 12 and x jumps
		' by 86, so 9 and 10 sit at x 0 and 36, and 12 and 13 at 158 and 194. This leaves the
		' 72–158 gap for button 11, placed below.
		For i = 9 To 13
			If i = 11 Then
				i = i + 1
				x = x + 86
			End If
			
			Menubtn(i).Visible = True
			Menubtn(i).Text = str & CStr(i)
			Menubtn(i).Bounds = New Rectangle(x, y, int_Width, int_Height)
			Menubtn(i).ForeColor = Color.Black
			Menubtn(i).BackgroundImage = Copy(bmp, x, y)
			Menubtn(i).PressedImage = Copy(bmp1, x, y)
			x = x + 36
		Next i
		
		int_Height = 50
		int_Width = 86
		' Button 11 is the wide page-toggle key and fills the gap left by the loop above.
		x = 72 : y = 150
		Menubtn(11).Visible = True
		Menubtn(11).Text = str & CStr(11)
		Menubtn(11).Bounds = New Rectangle(x, y, int_Width, int_Height)
		Menubtn(11).ForeColor = Color.Black
		Menubtn(11).BackgroundImage = Copy(bmp, x, y)
		Menubtn(11).PressedImage = Copy(bmp1, x, y)
		
		If bmp IsNot Nothing Then bmp.Dispose()
		If bmp1 IsNot Nothing Then bmp1.Dispose()
		If Curr_Skin = 0 Then
			bmp = New Bitmap(AppPath() & "/MenuNext.gif")
			bmp1 = New Bitmap(AppPath() & "/MenuNext_Pressed.gif")
		ElseIf Curr_Skin = 1 Then
			bmp = New Bitmap(AppPath() & "/MenuNext1.gif")
			bmp1 = New Bitmap(AppPath() & "/MenuNext_Pressed1.gif")
		End If
		
		int_Height = 50
		int_Width = 77
		x = 0 : y = 0
		' Second page, buttons 14–22, on the same three-per-row grid as the first page but cut
		' from the MenuNext images and hidden until Menu_11 toggles pages.
		For i = 14 To 22
			If x > 230 Then
				x = 0
				y = y + 50
			End If
			Menubtn(i).Visible = False
			Menubtn(i).Text = str & CStr(i)
			Menubtn(i).Bounds = New Rectangle(x, y, int_Width, int_Height)
			Menubtn(i).ForeColor = Color.Black
			Menubtn(i).BackgroundImage = Copy(bmp, x, y)
			Menubtn(i).PressedImage = Copy(bmp1, x, y)
			x = x + 77
		Next i
		If bmp IsNot Nothing Then bmp.Dispose()
		If bmp1 IsNot Nothing Then bmp1.Dispose()
		bool_Menu = True
		Panel_Menu.Visible = False
	End Sub
	
	Private Sub Menu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim p As PictureButton
		Try
			Try
				Pic_TipTxt.Visible = False
				str_Tip = ""
				lbl_Answer.Text = ""
				Tipbtn(1).Visible = False
				Tipbtn(2).Visible = False
			Catch ex As Exception
				
			End Try
			' The angle and bit panels are hidden on every click; branches that keep or return to
			' a category that uses them turn them back on.
			Pic_Angle.Visible = False
			Pic_Bit.Visible = False
			sound_play()
			' Option Strict Off allows this implicit cast; a sender that is not a PictureButton
			' raises an exception, which the outer handler catches.
			p = sender
			Select Case p.Text
				
				
				Case "Menu_0"
					
					' In each category case, choosing the category already active just closes the
					' panel, restores that category's extra controls and exits. This skips the
					' save and reload at the end.
					If Category <> 1 Then
						mnu_Math_Click()
					Else
						Panel_Menu.Visible = False
						txt_focus()
						Exit Sub
					End If
					
					
				Case "Menu_1"
					If Category <> 2 Then
						mnu_Trig_Click()
					Else
						Panel_Menu.Visible = False
						Pic_Angle.Visible = True
						txt_focus()
						Exit Sub
					End If
					
				Case "Menu_2"
					If Category <> 3 Then
						mnu_Hyp_Click()
					Else
						Pic_Angle.Visible = True
						Panel_Menu.Visible = False
						txt_focus()
						Exit Sub
					End If
					
				Case "Menu_3"
					
					If Category <> 5 Then
						mnu_Statistics_Click()
					Else
						Panel_Menu.Visible = False
						txt_focus()
						Exit Sub
					End If
					
				Case "Menu_4"
					
					If Category <> 4 Then
						mnu_Finance_Click()
					Else
						Panel_Menu.Visible = False
						txt_focus()
						Exit Sub
					End If
				Case "Menu_5"
					If Category <> 6 Then
						Hide_FunctionButton()
						mnu_Tip_Click()
					Else
						' A tip expression shorter than the 4-character "TIP(" prefix is reset to
						' it, and the person and percent fields are cleared.
						If txtVal.Text.Length() < 4 Then
							txtVal.Text = "TIP("
							txt_Person.Text = ""
							txt_Percent.Text = ""
						End If
						Panel_Menu.Visible = False
						' Device_Type picks which of two tip buttons is raised over pbtn(17).
						If Device_Type = 1 Then
							Tipbtn(1).Visible = True
							pbtn(17).SendToBack()
							Tipbtn(1).BringToFront()
						ElseIf Device_Type = 2 Then
							Tipbtn(2).Visible = True
							pbtn(17).SendToBack()
							Tipbtn(2).BringToFront()
						End If
						txt_focus()
						Exit Sub
					End If
					
				Case "Menu_7"
					If Category <> 7 Then
						Hide_FunctionButton()
						mnu_UnitConverter_Click()
					Else
						Panel_Menu.Visible = False
						txt_From.Focus()
						txt_From.Select(txt_From.Text.Length, 0)
						Exit Sub
					End If
					
				' These three cases open another screen and hide this form without exiting, so
				' they still reach the save and reload below.
				Case "Menu_6"
					FuncClass.mnu_Currency_Click()
					Me.Hide()
				Case "Menu_8"
					FuncClass.mnu_Solver_Click()
					Me.Hide()
				Case "Menu_14"
					FuncClass.mnu_DateTime_Click()
					Me.Hide()
				Case "Menu_15"
					If Category <> 11 Then
						Category = 11
						mnu_Matrix()
					Else
						Panel_Menu.Visible = False
						If Device_Type = 1 Then
							Tipbtn(1).Visible = True
							pbtn(17).SendToBack()
							Tipbtn(1).BringToFront()
						ElseIf Device_Type = 2 Then
							Tipbtn(2).Visible = True
							pbtn(17).SendToBack()
							Tipbtn(2).BringToFront()
						End If
						txt_focus()
						Exit Sub
					End If
				Case "Menu_16"
					If Category <> 13 Then
						mnu_BaseConv_Click()
					Else
						Panel_Menu.Visible = False
						Pic_Angle.Visible = True
						Pic_Bit.Visible = True
						txt_focus()
						Exit Sub
					End If
					
				Case "Menu_9"
					Panel_Menu.Visible = False
					FuncClass.mnu_Preferences_Click()
					Me.Hide()
					Exit Sub
					
				Case "Menu_10"
					Panel_Menu.Visible = False
					FuncClass.mnu_register_Click()
					Me.Hide()
					Exit Sub
					
				Case "Menu_11"
					' Flips between the two menu pages by checking whether button 0 is showing.
					' The panel stays open, so the angle and bit panels hidden at the top are
					' restored for categories 2, 3 and 13.
					If Menubtn(0).Visible = True Then
						For I = 0 To 8
							Menubtn(I).Visible = False
						Next I
						For I = 14 To 22
							Menubtn(I).Visible = True
						Next I
					Else
						For I = 0 To 8
							Menubtn(I).Visible = True
						Next I
						For I = 14 To 22
							Menubtn(I).Visible = False
						Next I
					End If
					If Category = 2 Or Category = 3 Then
						Pic_Angle.Visible = True
					ElseIf Category = 13 Then
						Pic_Angle.Visible = True
						Pic_Bit.Visible = True
					End If
					Exit Sub
				Case "Menu_12"
					Panel_Menu.Visible = False
					Help()
					txtVal.Focus()
					Exit Sub
					
				Case "Menu_13"
					Panel_Menu.Visible = False
					Dim hwnd As IntPtr
					' The window is found by this form's caption, then minimized.
					hwnd = FindWindow(Nothing, Me.Text)
					' The window is found by this form's caption.
					ShowWindow(hwnd, SW_MINIMIZE)
					Exit Sub
				Case Else
					Exit Sub
			End Select
			' Reached only by cases that did not exit. The per-category data is saved and then
			' reloaded, and lst_Category records the category in effect.
			Save_Data_byCategory()
			Load_Data_byCategory()
			
			lst_Category = Category
			
			Panel_Menu.Visible = False
			' Categories 7, 8, 9 and 10 do not get focus moved to the main entry box.
			If Category <> 7 And Category <> 9 And Category <> 8 And Category <> 10 Then
				txt_focus()
			End If
		Catch ex As Exception
			' Any failure closes the menu and shows the exception message.
			Panel_Menu.Visible = False
			MessageBox.Show(ex.Message)
		End Try
		
	End Sub
#End Region
#Region "Potrait"
	''' <summary>
	''' Lays out function buttons 0–11. Size comes from _width/_height, even though
	''' int_Width/int_Height are also set. Image coordinates x,y and placement w,t both step by 40
	''' and wrap together when x exceeds 161. With _x=0 that is x 0, 40, 80, 120, 160, then a new
	''' row 27 pixels down: five per row.
	''' </summary>
	Sub Potrait_Function_Button(ByVal _x As Integer, ByVal _y As Integer, ByVal _width As Integer, ByVal _height As Integer, ByVal left As Integer, ByVal top As Integer, ByVal arr() As String)
		Dim i As Integer
		Dim x, y, w, t As Integer
		Dim bmp, bmp1 As Bitmap
		
		If Curr_Skin = 0 Then
			bmp = New Bitmap(AppPath() & "/Function.gif")
			bmp1 = New Bitmap(AppPath() & "/FunctionPressed.gif")
		ElseIf Curr_Skin = 1 Then
			bmp = New Bitmap(AppPath() & "/Function1.gif")
			bmp1 = New Bitmap(AppPath() & "/FunctionPressed1.gif")
		End If
		
		x = _x : y = _y
		w = left : t = top
		int_Width = 38 : int_Height = 26
		For i = 0 To 11
			If x > 161 Then
				x = _x : y = y + 27
				w = left : t = t + 27
			End If
			
			pbtn(i).Visible = True
			pbtn(i).Text = arr(i)
			pbtn(i).Bounds = New Rectangle(w, t, _width, _height)
			pbtn(i).ForeColor = Color.Black
			pbtn(i).BackgroundImage = Copy(bmp, x, y)
			pbtn(i).PressedImage = Copy(bmp1, x, y)
			pbtn(i).Refresh()
			x = x + 40
			w = w + 40
		Next i
		If bmp IsNot Nothing Then bmp.Dispose()
		If bmp1 IsNot Nothing Then bmp1.Dispose()
	End Sub
	''' <summary>
	''' Hides function buttons 0–11; Menu_Click calls it before switching to tip or unit conversion.
	''' </summary>
	Sub Hide_FunctionButton()
		Dim j As Integer
		For j = 0 To 11
			pbtn(j).Visible = False
		Next j
	End Sub
#End Region
#Region "Landscape"
	''' <summary>
	''' Like the portrait layout, but placement and image wrap separately. Placement wraps when w
	''' exceeds 317, e.g. with left=0 at 0…280, so eight per row. The image wraps at x over 161, so
	''' screen rows can be longer than the image rows they are cut from.
	''' </summary>
	Sub LandScape_Function_Button(ByVal _x As Integer, ByVal _y As Integer, ByVal _width As Integer, ByVal _height As Integer, ByVal left As Integer, ByVal top As Integer, ByVal arr() As String)
		Dim i As Integer
		Dim x, y, w, t As Integer
		Dim bmp, bmp1 As Bitmap
		
		If Curr_Skin = 0 Then
			bmp = New Bitmap(AppPath() & "/Function.gif")
			bmp1 = New Bitmap(AppPath() & "/FunctionPressed.gif")
		ElseIf Curr_Skin = 1 Then
			bmp = New Bitmap(AppPath() & "/Function1.gif")
			bmp1 = New Bitmap(AppPath() & "/FunctionPressed1.gif")
		End If
		
		x = _x : y = _y
		w = left : t = top
		int_Width = 38 : int_Height = 26
		For i = 0 To 11
			
			If w > 317 Then
				w = left : t = t + 27
			End If
			If x > 161 Then
				x = _x : y = y + 27
				
			End If
			
			
			pbtn(i).Visible = True
			pbtn(i).Text = arr(i)
			pbtn(i).Bounds = New Rectangle(w, t, _width, _height)
			pbtn(i).ForeColor = Color.Black
			pbtn(i).BackgroundImage = Copy(bmp, x, y)
			pbtn(i).PressedImage = Copy(bmp1, x, y)
			pbtn(i).Refresh()
			x = x + 40 : w = w + 40
		Next i
	End Sub
	
	''' <summary>
	''' Lays out buttons 12–41 of the square keypad. Any exception, such as a missing image file, is
	''' swallowed and can leave the layout part done.
	''' </summary>
	Sub Square()
		Dim str As String
		Dim bmp, bmp1 As Bitmap
		Dim i, x, y As Integer
		Try
			If Curr_Skin = 0 Then
				bmp = New Bitmap(AppPath() & "/SquareNormal.gif")
				bmp1 = New Bitmap(AppPath() & "/SquarePressed.gif")
			ElseIf Curr_Skin = 1 Then
				bmp = New Bitmap(AppPath() & "/SquareNormal1.gif")
				bmp1 = New Bitmap(AppPath() & "/SquarePressed1.gif")
			End If
			
			int_Height = 26
			int_Width = 38
			
			x = 164 : y = 70
			str = "OTH"
			' Buttons 12–15 form a 2×2 block: x 164 and 201, then 238 exceeds 237 and wraps to y
			' 97.
			For i = 12 To 15
				If x > 237 Then x = 164 : y = y + 27
				pbtn(i).Visible = True
				pbtn(i).Text = str & CStr(i)
				pbtn(i).Bounds = New Rectangle(x, y, int_Width, int_Height)
				pbtn(i).ForeColor = Color.Black
				pbtn(i).BackgroundImage = Copy(bmp, x, y)
				pbtn(i).PressedImage = Copy(bmp1, x, y)
				x = x + 37
			Next i
			int_Height = 19
			int_Width = 45
			x = 4 : y = 124
			str = "MID"
			For i = 16 To 20
				pbtn(i).Visible = True
				pbtn(i).Text = str & CStr(i)
				pbtn(i).Bounds = New Rectangle(x, y, int_Width, int_Height)
				pbtn(i).ForeColor = Color.Black
				pbtn(i).BackgroundImage = Copy(bmp, x, y)
				pbtn(i).PressedImage = Copy(bmp1, x, y)
				x = x + 47
			Next i
			
			int_Width = 45
			int_Height = 23
			x = 4 : y = 144
			' Twenty buttons labelled from arr_String(0–19), five per row at x 4, 51, 98, 145,
			' 192, with rows at y 144, 168, 192 and 216.
			For i = 21 To 40
				If x > 237 Then x = 4 : y = y + 24
				pbtn(i).Visible = True
				pbtn(i).Text = arr_String(i - 21)
				pbtn(i).Bounds = New Rectangle(x, y, int_Width, int_Height)
				pbtn(i).ForeColor = Color.Black
				pbtn(i).BackgroundImage = Copy(bmp, x, y)
				pbtn(i).PressedImage = Copy(bmp1, x, y)
				x = x + 47
			Next i
			
			int_Height = 26
			int_Width = 73
			x = 164 : y = 43
			pbtn(41).Visible = True
			pbtn(41).Text = "MENU"
			pbtn(41).Bounds = New Rectangle(x, y, int_Width, int_Height)
			pbtn(41).ForeColor = Color.Black
			pbtn(41).BackgroundImage = Copy(bmp, x, y)
			pbtn(41).PressedImage = Copy(bmp1, x, y)
			If bmp IsNot Nothing Then bmp.Dispose()
			If bmp1 IsNot Nothing Then bmp1.Dispose()
			
			txtVal.Width = 236
			
			' After the buttons are placed, the portrait flags are set and the form style and the
			' menu and keypad positions are applied.
			bool_Ptrt = True : bool_Potrait = True
			Apply_FormStyle()
			Set_Location_Menu()
			Set_location_K()
		Catch ex As Exception
			
		End Try
	End Sub
#End Region
End Class
