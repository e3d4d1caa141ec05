' Shared state and helpers for the calculator, kept in a VB Module, so every Public member can be
' reached from any form without qualification and lives as long as the process. It defines integer
' codes and enums for modes and settings, a keypad label array, and shared references to forms.
' The helper routines filter strings, size forms to the screen, play a sound chosen by Pref_Sound,
' and start the help viewer through native coredll.dll calls. Module fields initialize in the
' order they are written, so numberFormatInfo must come before decimalSeparator, and
' decimalSeparator before arr_String.
Imports System.Runtime.InteropServices
Imports Nini
Imports Nini.Config
Imports System.Drawing.Printing
Imports System.io
Imports C1.Win.C1FlexGrid
Imports System.Globalization
Imports System.Resources

Module Module2


    ''' <summary>
    ''' These are distinct consecutive codes from 0 to 13, with NONE as 0, so an Integer field can
    ''' hold exactly one of them.
    ''' </summary>
    Public Const NONE As Integer = 0
    Public Const _MATH As Integer = 1
    Public Const TRIG As Integer = 2
    Public Const TRIG_HYP As Integer = 3
    Public Const FINANCE As Integer = 4
    Public Const STATISTICS As Integer = 5
    Public Const TIP As Integer = 6
    Public Const UNIT_CONV As Integer = 7
    Public Const CURR_CONV As Integer = 8
    Public Const _SOLVER As Integer = 9
    Public Const _DATETIME As Integer = 10
    Public Const MATRIX_TYPE As Integer = 11
    Public Const FUNCTION_GRAPH As Integer = 12
    Public Const BASE_CONV As Integer = 13

    Public Const PI As Double = 3.14159

    Public Const POCKET_PC_NORMAL As Integer = 1

    Public Const POCKET_PC_SQUARE As Integer = 2

    Public errvalue As String = "123"

    Public Enum Skin
        Green = 0
        Gray = 1
    End Enum

    Public Enum Sound_Type
        Loud = 0
        Soft = 1
        None = 2
    End Enum

    Public Enum DateTime_Format
        US = 0
        European = 1
    End Enum

    Public Enum Base
        Dec = 0
        Bin = 1
        Hex = 2
        Oct = 3
    End Enum

    Public Enum Bit
        Eight = 0
        Sixteen = 1
        ThirtyTwo = 2
    End Enum

    Public Enum Reg_State
        Evaluation = 0
        Expired = 1
        Registered = 2
    End Enum

    ''' <summary>
    ''' This is the Windows CE call that shows or hides the soft input panel, depending on the flag
    ''' it is given.
    ''' </summary>
    Public Declare Function SipShowIM Lib "coredll.dll" (ByVal dwFlag As Int32) As Boolean

    ''' <summary>
    ''' This is the standard ShowWindow command value for minimizing a window, meant to be passed as
    ''' nCmdShow.
    ''' </summary>
    Public Const SW_MINIMIZE As Int32 = 6

    Public _Culture As System.Globalization.CultureInfo


    '' Determine the numeric formatting characters
    Public Dim numberFormatInfo As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
    ''' <summary>
    ''' It is read once, when the module first initializes, so a later change to the device culture
    ''' does not reach this value or arr_String.
    ''' </summary>
    Public Dim decimalSeparator As String = numberFormatInfo.NumberDecimalSeparator
    ''' <summary>
    ''' The decimal key takes the current culture's separator, so on a culture that uses a comma
    ''' this entry is "," and not ".".
    ''' </summary>
    Public arr_String As String() = New String() {"7", "8", "9", "/", "CLEAR", "4", "5", "6", "*", "M+", "1", "2", "3", "-", "MR", "0", decimalSeparator, "CHS", "+", "="}
    Public bool_SkinChanged As Boolean = True
    Public arr_main As String()
    Public Const COMMA As String = "¸"

    Public arr_Dec As String()
    Public arr1 As String()
    Public arr_Hex As String()
    Public arr_Bin As String()
    Public arr_Oct As String()

    Public tbase As Integer
    Public tbit As Integer


    Public bool_Ptrt As Boolean
    Public bool_EqSolve As Boolean
    Public Val_N As Integer
    Public Last_N As Integer = 0
    Public Angle_Type As Integer
    Public Dec_Type As Integer
    Public DecP As Integer
    Public Matrix1() As _Matrix
    Public Result_Matrix(,) As Double
    Public Pref_Sound As Integer
    Public App_State As Integer

    Public Pref_DateTime As Integer

    Public Category As Integer

    Public Curr_Skin As Integer
    Public Curr_index As Integer

    Public strOwner As String
    Public value As String
    Public result As Integer

    ''' <summary>
    ''' VB array bounds are upper bounds, so (6) gives seven elements, with indices 0 to 6.
    ''' </summary>
    Public StackFinance(6) As Double
    Public strserial As String
    Public strreturnVal As String

    ''' <summary>
    ''' This is a fixed culture, so numbers can be formatted or parsed the same way whatever the
    ''' device culture is.
    ''' </summary>
    Public CultureEnglish As New CultureInfo("en-US")

    '' File Path
    Public strformName As String
    Public strdbPath As String

    Public _Error As Boolean

    Public I As Long
    Public x As Long

    '' stack for statistics
    Public stack_stats() As Double

    Public module_Created As Boolean
    Public obj_main1 As MxCalcSE

    Public objBase As clsBaseConv
    Public obj_Currency As Webmoney
    Public obj_Solver As Equation_Solver
    Public obj_DateTime As Date_Time
    Public obj_About As frmAbout
    Public obj_Lic As frmLicense
    Public obj_Pref As Preferences
    Public objAmort As frmmortgage
    Public objLoan As frmloan
    Public Graph_Intialize As Boolean
    Public Device_Type As Integer

    ''' <summary>
    ''' Startup does no more than create a FuncClass and call its Intialize_Reg.
    ''' </summary>
    Sub Main()
        Dim obj As New FuncClass
        obj.Intialize_Reg()
    End Sub

    ''' <summary>
    ''' Several inputs share one output, so "1023", "1024", "1056", "1064" and "1141" all give
    ''' "1021". Any code not listed comes back unchanged.
    ''' </summary>
    Public Function SID(ByVal strUID As String) As String
        If strUID = "1015" Or strUID = "1111" Then
            Return "1110"
        ElseIf strUID = "1109" Or strUID = "1012" Then
            Return "1020"
        ElseIf strUID = "1023" Or strUID = "1024" Or strUID = "1056" Or strUID = "1064" Or strUID = "1141" Then
            Return "1021"
        ElseIf strUID = "1127" Then
            Return "1114"
        ElseIf strUID = "1143" Then
            Return "1117"
        ElseIf strUID = "1142" Then
            Return "1037"
        Else
            Return strUID
        End If
    End Function

    ''' <summary>
    ''' This maps each single digit character to a fixed string. Any other input reaches End
    ''' Function with no Return, so the function returns Nothing.
    ''' </summary>
    Public Function keyser(ByVal a As String) As String
        If a = "0" Then
            Return "T"
        ElseIf a = "1" Then
            Return "S"
        ElseIf a = "2" Then
            Return "i045"
        ElseIf a = "3" Then
            Return "Yt1"
        ElseIf a = "4" Then
            Return "Ls1"
        ElseIf a = "5" Then
            Return "7d"
        ElseIf a = "6" Then
            Return "L90p1"
        ElseIf a = "7" Then
            Return "3"
        ElseIf a = "8" Then
            Return "x8rd"
        ElseIf a = "9" Then
            Return "R"
        End If
    End Function

    Public Function AppPath() As String
        ' Location is the file path of the running assembly, and GetDirectoryName strips the file
        ' name from it.
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>
    ''' Does what the device shell does to a top-level form before its Load: gives it the screen's
    ''' work area with no border, 240x294 on a portrait screen, 320x214 on a landscape one and
    ''' 240x240 on a square one. The keypad forms lay out their keys only at these sizes.
    ''' </summary>
    Public Sub Fit_WorkArea(ByVal frm As Form)
        Dim scr As Rectangle = Screen.PrimaryScreen.Bounds
        frm.FormBorderStyle = FormBorderStyle.None
        ' WinForms honours an assigned Location only when StartPosition is Manual, so this line
        ' must stay ahead of the Location assignment.
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = Screen.PrimaryScreen.WorkingArea.Location
        If scr.Width > scr.Height Then
            frm.Size = New Size(320, 214)
        ElseIf scr.Width < scr.Height Then
            frm.Size = New Size(240, 294)
        Else
            frm.Size = New Size(240, 240)
        End If
    End Sub

    ''' <summary>
    ''' Keeps only ASCII digits and letters, in their original order; for example, "AB-12 c" becomes
    ''' "AB12c". The arr(25) allocation is replaced by ToCharArray, so input length is not limited
    ''' to 26 characters.
    ''' </summary>
    Public Function Return_String(ByVal str As String) As String
        Dim arr(25) As Char
        Dim idx As Integer
        ' VB's "=" treats Nothing as equal to "", so both an empty string and Nothing are returned
        ' as they are.
        If str = "" Then
            Return str
        End If
        arr = str.ToCharArray()
        str = ""
        For idx = 0 To arr.GetLength(0) - 1
            ' The three ranges are 48 to 57 for '0' to '9', 65 to 90 for 'A' to 'Z', and 97 to 122
            ' for 'a' to 'z'.
            If (Asc(arr(idx)) >= 48 And Asc(arr(idx)) <= 57) Or (Asc(arr(idx)) >= 65 And Asc(arr(idx)) <= 90) Or (Asc(arr(idx)) >= 97 And Asc(arr(idx)) <= 122) Then
                str += arr(idx).ToString
            End If
        Next
        Return str
    End Function

    ''' <summary>
    ''' Cuts the string at its first NUL character, for example "ab" &amp; Chr(0) &amp; "cd" gives
    ''' "ab". A string with no NUL is rebuilt unchanged, and an empty string or Nothing returns at
    ''' once.
    ''' </summary>
    Public Function Return_String1(ByVal str As String) As String
        Dim arr() As Char
        Dim idx As Integer
        If str = "" Then
            Return str
        End If
        arr = str.ToCharArray()
        str = ""
        For idx = 0 To arr.GetLength(0) - 1
            If Asc(arr(idx)) = 0 Then
                Exit For
            Else
                str += arr(idx).ToString
            End If
        Next
        Return str
    End Function

    ''' <summary>
    ''' Pref_Sound is compared against Sound_Type values. Choosing None leaves before any sound
    ''' object is made.
    ''' </summary>
    Public Sub sound_play()
        Dim ss As sound
        Dim filename As String
        Select Case Pref_Sound
            Case Sound_Type.Loud
                filename = "\Loud"
            Case Sound_Type.Soft
                filename = "\Soft"
            Case Sound_Type.None ' Silient
                Exit Sub
        End Select
        ' The file name is joined directly to the assembly folder, so the "\" prefix on each name
        ' supplies the separator.
        ss = New sound(AppPath() & filename)
        ss.Play()
    End Sub

#Region "HELP--------->"

    ''' <summary>
    ''' This is a class, so the marshaller hands CreateProcess a pointer to it. Its fields follow
    ''' the order of the Windows PROCESS_INFORMATION structure that CreateProcess fills in.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class ProcessInfo
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessID As IntPtr
        Public ThreadID As IntPtr
    End Class


    ''' <summary>
    ''' FindWindow returns the handle of a top-level window whose class name and title match, or
    ''' IntPtr.Zero when there is none.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="FindWindow")> _
    Public Function FindWindow(ByVal className As String, ByVal WindowsName As String) As IntPtr
    End Function

    <DllImport("coredll.dll", EntryPoint:="CloseHandle")> _
    Private Function CloseHandle(ByVal hObject As IntPtr) As Int32
    End Function

    <DllImport("coredll.dll", EntryPoint:="ShowWindow")> _
    Public Function ShowWindow(ByVal hwnd As IntPtr, ByVal nCmdShow As Int32) As Int32
    End Function

    <DllImport("coredll.dll", EntryPoint:="CreateProcess")> _
    Public Function CreateProcess(ByVal imageName As String, _
                    ByVal cmdLine As String, _
                    ByVal lpProcessAttributes As IntPtr, _
                    ByVal lpThreadAttributes As IntPtr, _
                    ByVal boolInheritHandles As Int32, _
                    ByVal dwCreationFlags As Int32, _
                    ByVal lpEnvironment As IntPtr, _
                    ByVal lpCurrentDir As IntPtr, _
                    ByVal si As Byte(), _
                    ByVal pi As ProcessInfo) As Int32
    End Function

    Public Sub Help()
        Const maxpath As Integer = 129
        ' The upper bound is maxpath - 1 = 128, which gives a zeroed buffer of 129 bytes.
        Dim si(maxpath - 1) As Byte
        Dim procInfo As ProcessInfo
        procInfo = New ProcessInfo()

        ' This starts peghelp.exe with "MxCalc.htm" as its command line. A nonzero result means
        ' the process was created and procInfo holds its handles.
        If CreateProcess("peghelp.exe", "MxCalc.htm", System.IntPtr.Zero, System.IntPtr.Zero, 0, 0, System.IntPtr.Zero, System.IntPtr.Zero, si, procInfo) <> 0 Then
            ' Neither handle is used after the launch. Closing both releases them without ending
            ' the help process.
            CloseHandle(procInfo.hProcess)
            CloseHandle(procInfo.hThread)
        End If
    End Sub

#End Region
End Module
