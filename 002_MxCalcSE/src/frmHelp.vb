' Shows help text chosen by the caller and closes when a picture button is tapped. The constructor
' builds that button in code after InitializeComponent and wires it to helpok_Click. The Load
' handler reads strformName, so that value must be set before the form is first shown. It then
' copies one fixed block of text into txtHelp, and each branch covers one screen or reference
' table. Tapping the button calls Close, which in turn raises the Closing event handled near the
' end.
Option Strict OFF
Option Explicit On

Imports System.ComponentModel
Imports System.Windows.Forms

Public Class frmHelp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        helpok = New PictureButton
        ' Setting Parent adds the button to this form's Controls collection, so it is drawn on the
        ' form without a separate Controls.Add call.
        helpok.Parent = Me
        ' The bounds give a strip 240 pixels wide and 24 high, starting 268 pixels from the top of
        ' the client area. Nothing here anchors it, so resizing the form or moving txtHelp means
        ' changing these numbers by hand.
        helpok.Bounds = New Rectangle(0, 268, 240, 24)
        helpok.ForeColor = Color.Black
        ' Image 0 is the normal picture and image 1 the pressed one. IList1 must therefore hold at
        ' least two images, or these lines throw while the form is being constructed.
        helpok.BackgroundImage = IList1.Images(0)
        helpok.PressedImage = IList1.Images(1)

    End Sub

    ''' <summary>
    ''' The button ends the form with Close rather than hiding it as Form_OKClick does.
    ''' </summary>
    Private Sub helpok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpok.Click

        Close()

    End Sub

    ''' <summary>
    ''' Hides the form without closing it, so its text and button stay in place and the same
    ''' instance can be shown again.
    ''' </summary>
    Private Sub Form_OKClick()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Runs before the form is first displayed and picks the help text by comparing strformName
    ''' with each literal in turn. A value that matches no branch leaves txtHelp with whatever text
    ''' it already holds. Lines are joined with ControlChars.CrLf, and a doubled CrLf leaves a blank
    ''' line between sections.
    ''' </summary>
    Private Sub frmHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The value "a" gives the general guide in one text. It covers the main screen,
        ' calculators, the unit converter, conversion, swapping, options and adding new items.
        If strformName = "a" Then
            Me.txtHelp.Text = "Welcome to MxCalc  Calculator." & ControlChars.CrLf & " To start with, you can use these Calculators from the Main screen by selecting the group to which the calculator belongs and then by tapping on Launch Button." & ControlChars.CrLf & ControlChars.CrLf & "In addition to this there is Unit Conversion Utility, which is integrated with this system." & ControlChars.CrLf & "To launch Unit Conversion Utility go to " & ControlChars.CrLf & "'MxCalc'menu - >'Conv' button ." & ControlChars.CrLf & ControlChars.CrLf & "Options module helps you to customize Properties, Units, Calculator(s), and Group(s) by making them visible or hidden thereby saving the time to load." & ControlChars.CrLf & ControlChars.CrLf & "You can also add New Property, Unit, and Group from the 'New' inside 'New' Menu of MxCalc " & ControlChars.CrLf & ControlChars.CrLf & "Calculator(s)" & ControlChars.CrLf & ControlChars.CrLf & "How to.." & ControlChars.CrLf & "The calculator consists of Inputs and Outputs. After entering the values in all the Inputs(Mandatory) press 'Calculate' button ." & ControlChars.CrLf & ControlChars.CrLf & "Unit Converter" & ControlChars.CrLf & "This module of unit converter offers a very comprehensive collection of properties with respective units. A very useful utility to convert values from one unit to another unit." & ControlChars.CrLf & "1. Select an option from top of the screen. Selecting a Group or Property will display the Formulas or Units respectively." & ControlChars.CrLf & "2. Select items from the list (multiple selection supported) and then tap on " & ControlChars.CrLf & "'- >' Button to hide or " & ControlChars.CrLf & "'< - ' Button to show." & ControlChars.CrLf & " Tapping on " & ControlChars.CrLf & "'=>' Button will make all the items in the Left list Hidden and tapping on " & ControlChars.CrLf & "'<=' Button will make all the items in the Right list Visible" & ControlChars.CrLf & "Note: Properties and Groups marked, as Hidden will not be displayed in the List." & ControlChars.CrLf & ControlChars.CrLf & "Conversion" & ControlChars.CrLf & ControlChars.CrLf & "Following are the steps for Converting Values: -" & ControlChars.CrLf & "1. Choose a property from the list" & ControlChars.CrLf & "2. Enter the value and choose a unit from the 'From Value'" & ControlChars.CrLf & "3. Choose a unit from the 'To Value' and click Calculate to see the conversion." & ControlChars.CrLf & "4. If any constants are available for the physical property, they show up in the Constants list." & ControlChars.CrLf & ControlChars.CrLf & "Swapping" & ControlChars.CrLf & "You can use the Swap button to swap the value entered in 'From Value' with the value entered in 'To Value'." & ControlChars.CrLf & "Note: Properties marked, as Hidden will not be displayed in the List. Same goes with the Units." & ControlChars.CrLf & ControlChars.CrLf & "Options" & ControlChars.CrLf & "The options module allows you to hide/show items in the list of Groups, Properties, Formulas and Units. The items, which are very rarely used, can be hidden. Those items which are marked as hidden are not populated in the list and hence making the list short and easy to scroll." & ControlChars.CrLf & ControlChars.CrLf & "New Item" & ControlChars.CrLf & "This module is used to add new Group, Property & Unit. The items which are very rarely used can be hidden, so it does not show up in the list and hence making the list short and easy to scroll." & ControlChars.CrLf & "Following are the steps for adding new values in the database: -" & ControlChars.CrLf & "1. Select an option from top of the screen." & ControlChars.CrLf & "2. (a) New Group - Enter the New Group name in the Edit Area and click on 'Add' button." & ControlChars.CrLf & "2. (b) New Property - Enter the New Property name in the Edit Area next to 'Property Name' and the Base Unit of that Property click on 'Add' button. The value of Base Unit will be 1. All other units added to this Property will have values with respect to this unit." & ControlChars.CrLf & "2. (c) New Unit - Enter the New Unit name in the Edit Area next to 'Unit Name'. Enter Unit Value next to in the edit area next to 'Factor' and select a Base Unit."
        ElseIf strformName = "PSE" Then
            ' The value "PSE" lists the supported trigonometric and mathematical functions, one
            ' per line, each name followed by a dash and its description. This text ends with a
            ' trailing CrLf, unlike the other branches.
            Me.txtHelp.Text = "Supported Functions" & ControlChars.CrLf & ControlChars.CrLf & "Trigonometric Functions" & ControlChars.CrLf & ControlChars.CrLf & "sin - Returns the sine of the given angle." & ControlChars.CrLf & "cos - Returns the cosine of the given angle." & ControlChars.CrLf & "tan - Returns the tangent of the given angle." & ControlChars.CrLf & "asin - Returns the arcsine of the given number. " & ControlChars.CrLf & "acos - Returns the inverse hyperbolic cosine of any real number. Number must be greater than or equal to 1. The inverse hyperbolic cosine is the value whose hyperbolic cosine is number, so ACOSH(COSH(number)) equals number." & ControlChars.CrLf & "atan - Returns the arctangent of a number. The arctangent is the angle whose tangent is number." & ControlChars.CrLf & "sinh - Returns the hyperbolic sine of a real number." & ControlChars.CrLf & "cosh - Returns the hyperbolic cosine of a real number" & ControlChars.CrLf & "tanh - Returns the hyperbolic tangent of a real number" & ControlChars.CrLf & "asinh - Returns the inverse hyperbolic sine of a real number. The inverse hyperbolic sine is the value whose hyperbolic sine is number, so ASINH(SINH(number)) equals number." & ControlChars.CrLf & "acosh - Returns the inverse hyperbolic cosine of a number. Number must be greater than or equal to 1. The inverse hyperbolic cosine is the value whose hyperbolic cosine is number, so ACOSH(COSH(number)) equals number." & ControlChars.CrLf & "atanh - Returns the inverse hyperbolic tangent of a number. Number must be between - 1 and 1 (excluding - 1 and 1). The inverse hyperbolic tangent is the value whose hyperbolic tangent is number, so ATANH(TANH(number))equals number." & ControlChars.CrLf & "Mathematical functions" & ControlChars.CrLf & ControlChars.CrLf & "ln - Returns the logarithm of a number to the natural base 'e'." & ControlChars.CrLf & "log10 - Returns the logarithm of a number to the base 10." & ControlChars.CrLf & "log2 - Returns the logarithm of a number to the base 2." & ControlChars.CrLf & "abs - Returns the absolute value of a number. The absolute value of a number is the number without its sign." & ControlChars.CrLf & "e[x] - Returns e raised to the power of number. The constant e equals 2.71828182845904, the base of the natural logarithm. To calculate powers of other bases, use the exponentiation operator (^). EXP is the inverse of log, the natural logarithm of number.)." & ControlChars.CrLf & "x^2 - Returns the square of a number." & ControlChars.CrLf & "x^3 - Returns the cube of a number." & ControlChars.CrLf & "x^1/3 - Returns the cube root(croot) of a number." & ControlChars.CrLf & "1/x - Returns the inverse of a number." & ControlChars.CrLf & "1/x^2 - Returns the inverse of square of the number." & ControlChars.CrLf
        ElseIf strformName = "PMR" Then
            ' The values "PMR", "PA" and "PIEC" each give a short description of one reference
            ' table: motor ampere ratings, dry-air properties and frame dimensions respectively.
            Me.txtHelp.Text = "Contains references for Motor Ampere Rating."
        ElseIf strformName = "PA" Then
            ' The four dry-air properties are numbered and each sits on its own line after the
            ' heading sentence.
            Me.txtHelp.Text = "Contains data on the following properties of dry air at various temperatures:" & ControlChars.CrLf & "1. Absolute Temperature Ratio" & ControlChars.CrLf & "2. Specific Heat" & ControlChars.CrLf & "3. Density" & ControlChars.CrLf & "4. Absolute Viscosity"
        ElseIf strformName = "PIEC" Then
            ' Each frame dimension item sits on its own line, numbered with a middle dot after the
            ' digit.
            Me.txtHelp.Text = "Reference for dimensions for NEMA Standard Frames including: " & ControlChars.CrLf & "1· NEMA frame numbers" & ControlChars.CrLf & "2· Bolt patterns for mounting feet" & ControlChars.CrLf & "3· Shaft center distance" & ControlChars.CrLf & "4· Shaft diameter and length" & ControlChars.CrLf & "5· Keyway dimensions"

        ElseIf strformName = "b" Or strformName = "c" Then

            ' The values "b" and "c" share one text about calculator screens, the in-place unit
            ' converter and the input panel. Or evaluates both comparisons, which makes no
            ' difference here since neither has side effects.
            Me.txtHelp.Text = "Caluclator" & ControlChars.CrLf & ControlChars.CrLf & "The calculator consists of Inputs and Outputs.After entering the values in all the Inputs(Mandatory) select 'Calculate' from the dropdown list. To return to the main screen select 'Return'" & ControlChars.CrLf & ControlChars.CrLf & "InPlace Unit Converter :- You can now convert units with the help of InPlace unit converter utility which is strongly integrated with calculator in a manner by which you can enter the inputs in the Unit you have acquired the value." & ControlChars.CrLf & ControlChars.CrLf & "This is usefull at the time of changing between US-Metric units. To select the Unit click on the small button next to each & every Input Box." & ControlChars.CrLf & "Before tapping on the conversion button you will need to enter the value in the Inputs Box." & ControlChars.CrLf & ControlChars.CrLf & "For example if you have the acquired the value in Centimeters & the Inputs requires in Inches, in such case you need to select Centimeters from the list of Units that you see after tapping on the Conversion button. " & ControlChars.CrLf & ControlChars.CrLf & "Input Panel :- Used to enter values for inputs, the Input Panel is a very smartly designed Number Pad. Just tap on any Input Box and then tap on any number pad item to enter the data."
        ElseIf strformName = "d" Then

            ' The value "d" covers adding new properties and units. Unlike the "a" text, it has no
            ' step for adding a new group.
            Me.txtHelp.Text = "New Values" & ControlChars.CrLf & ControlChars.CrLf & "This module allows you to add new Group, Property & Unit. The items which are very rarely used can be hidden, so it does not show up in the list and hence making the list short and easy to scroll." & ControlChars.CrLf & ControlChars.CrLf & "Following are the steps for adding new values in the database:-" & ControlChars.CrLf & ControlChars.CrLf & "1. Select an option from top of the screen." & ControlChars.CrLf & ControlChars.CrLf & "2. (a) New Property - Enter the New Property name in the Edit Area next to 'Property Name' and the Base Unit of that Property tap on 'Add' button. The value of Base Unit will be 1. All other units added to this Property will have values with respect to this unit." & ControlChars.CrLf & ControlChars.CrLf & "2. (b) New Unit - Enter the New Unit name in the Edit Area next to 'Unit Name'. Enter Unit Value next to in the edit area next to 'Factor' and select a Base Unit. For example "
        ElseIf strformName = "e" Then

            ' The value "e" explains the options screen. It gives separate steps for groups and
            ' properties and for formulas and units, and describes what the four arrow buttons do.
            Me.txtHelp.Text = "Options" & ControlChars.CrLf & ControlChars.CrLf & "The options module allows you to hide/show items in the list of Groups, Properties, Formulas & Units. The items which are very rarely used can be hidden. Those items which are marked as hidden are not populated in the list and hence making the list short and easy to scroll." & ControlChars.CrLf & ControlChars.CrLf & "Following are the steps for Hiding/Showing any Group or Property :-" & ControlChars.CrLf & ControlChars.CrLf & "1. Select an option from top of the screen.This will load the lists with visible items (left) and Hidden items (right)." & ControlChars.CrLf & ControlChars.CrLf & "2. Select items from the list (multiple selection supported) and then tap on " & ControlChars.CrLf & "'->' Button to hide or " & ControlChars.CrLf & "'<-' Button to show." & ControlChars.CrLf & "Tapping on '=>' Button will make all the items in the Left list Hidden " & ControlChars.CrLf & " And tapping on " & ControlChars.CrLf & "'<=' Button will make all the items in the Right list Visible." & ControlChars.CrLf & ControlChars.CrLf & "Following are the steps for Hiding/Showing any Formula or Unit :-" & ControlChars.CrLf & ControlChars.CrLf & "1. Select an option from top of the screen. Selecting a Property will display Units respectively." & ControlChars.CrLf & ControlChars.CrLf & "2. Select items from the list (multiple selection supported) and then tap on " & ControlChars.CrLf & "'->' Button to hide or " & ControlChars.CrLf & "'<-' Button to show. Tapping on " & ControlChars.CrLf & "'=>' Button will make all the items in the Left list Hidden and tapping on " & ControlChars.CrLf & "'<=' Button will make all the items in the Right list Visible." & ControlChars.CrLf & ControlChars.CrLf & "Note : Properties and Groups marked as Hidden will not be displayed in the List."
        ElseIf strformName = "f" Then

            ' The value "f" is the unit conversion guide, a standalone form of the conversion and
            ' swapping parts of the "a" text.
            Me.txtHelp.Text = "Unit Conversion Help" & ControlChars.CrLf & ControlChars.CrLf & "This module of unit converter offers a very comprehensive collection of properties with respective units. A very usefull utility to Convert Values from one unit to another." & ControlChars.CrLf & ControlChars.CrLf & "Following are the steps for Converting Values :-" & ControlChars.CrLf & ControlChars.CrLf & "1. Choose a property from the list." & ControlChars.CrLf & ControlChars.CrLf & "2. Enter the value and Choose a unit from the 'From Value'" & ControlChars.CrLf & ControlChars.CrLf & "3. Choose a unit from the 'To Value' and tap Calculate to see the conversion." & ControlChars.CrLf & ControlChars.CrLf & "4. If any constants are available for the physical property, they show up in the Constants list." & ControlChars.CrLf & ControlChars.CrLf & "You can use the Swap button to swap the value entered in 'From Value' with the value entered in 'To Value'." & ControlChars.CrLf & ControlChars.CrLf & "Note : Properties marked as Hidden will not be displayed in the List. Same goes with the Units."
        End If
    End Sub
    ''' <summary>
    ''' Runs whenever the form closes, whether from helpok_Click or the window's own close. It
    ''' leaves e.Cancel unset, so the close is not stopped here.
    ''' </summary>
    Private Sub frmHelp_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Close()
    End Sub


    Private Sub txtHelp_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHelp.TextChanged

    End Sub

End Class
