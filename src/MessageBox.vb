' Shows a modal dialog that ignores most of the caller's text and shows a random insult instead,
' and returns which button was pressed. Show stores the message, caption and button set in shared
' fields, then CreateMessageBox lays out the reused form, label, buttons and picture. It fills
' them from the random Get* helpers, each of which refills its word list through an Initialize*
' sub. The click handlers write ButtonClicked and close the form, which lets ShowDialog, and then
' Show, return. Every call reuses the same shared form, controls and fields.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System.Math
Imports Microsoft.VisualBasic

Public Class MessageBox

#Region "Var Declarations"
    ''' <summary>
    ''' All instances share one Random, made by the first instance. So the new MyRandom in each
    ''' getter draws from one sequence instead of seeding a fresh generator each time.
    ''' </summary>
    Private Class MyRandom
        Private Shared _rnd As Random
        Public Sub New()
            If _rnd Is Nothing Then
                _rnd = New Random()
            End If
        End Sub
        Public Function [Next]() As Integer
            Return _rnd.Next()
        End Function
        Public Function [Next](ByVal maxValue As Integer) As Integer
            Return _rnd.Next(maxValue)
        End Function
        ''' <summary>
        ''' maxValue is exclusive, so callers pass an upper bound plus 1 to make the last index
        ''' reachable.
        ''' </summary>
        Public Function [Next](ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
            Return _rnd.Next(minValue, maxValue)
        End Function 'Next
    End Class

    ''' <summary>
    ''' These arrays start as Nothing. Each is filled by its Initialize* sub, which also sets the
    ''' matching UBound field that the getters read, and it is refilled on every use.
    ''' </summary>
    Private Shared RudeCaptionStrings() As String
    Private Shared RudeMessageStrings() As String
    Private Shared RudeAdjectiveStrings() As String
    Private Shared RudeImageStrings() As String
    Private Shared TitleStrings() As String
    Private Shared RudeNounStrings() As String
    ''' <summary>
    ''' WithEvents lets the Handles clauses on the click handlers attach to these buttons. The
    ''' buttons are created once and kept for the life of the class.
    ''' </summary>
    Private Shared WithEvents _btn1 As New Button()
    Private Shared WithEvents _btn2 As New Button()
    Private Shared _msgBox As New Form()
    Private Shared _lbl As New Label()
    Private Shared _pic As New PictureBox()
    Private Shared resources As New System.Resources.ResourceManager(GetType(MessageBox))
    Private Shared _strCaption As String = ""
    Private Shared _strText As String = ""
    Private Shared _rBtn As RudeButton
    Private Shared _intRudeMessageStringsUBound, _intRudeAdjectiveStringsUBound,
         _intRudeNounStringsUBound, _intTitleStringsUBound,
         _intRudeImageStringsUBound, _intRudeCaptionsUBound As Integer
    Private Shared _rmbRet As RMBReturnValue
    ''' <summary>
    ''' This is the minimum form height when the label is short.
    ''' </summary>
    Private Shared _intDefaultHeight As Integer = 150
#End Region

#Region "Properties"
    ''' <summary>
    ''' This holds the value Show returns. Show resets it to RMB_Cancel and the click handlers
    ''' overwrite it.
    ''' </summary>
    Private Shared Property ButtonClicked() As RMBReturnValue
        Get
            Return _rmbRet
        End Get
        Set(ByVal Value As RMBReturnValue)
            _rmbRet = Value
        End Set
    End Property

    Private Shared Property Caption() As String
        Get
            Return _strCaption
        End Get
        Set(ByVal Value As String)
            _strCaption = Value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' The text shown in the odd branch of GetRudeMessage, where ", " and a title phrase follow it.
    ''' </summary>
    Private Shared Property RudeMessage() As String
        Get
            Return _strText
        End Get
        Set(ByVal Value As String)
            ' Trim runs on the argument itself, so passing Nothing raises a NullReferenceException
            ' here.
            _strText = Value.Trim()
            Dim strLength As Integer = _strText.Length
            If strLength > 0 Then
                ' Only one trailing mark is dropped, so "Save failed!" becomes "Save failed",
                ' while "Huh?!" becomes "Huh?". An empty string skips the check.
                If _strText(strLength - 1) = "." OrElse _
                   _strText(strLength - 1) = "!" OrElse _
                   _strText(strLength - 1) = "?" Then
                    _strText = _strText.Remove(strLength - 1, 1)
                End If
            End If
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' The order is: store the inputs, reset the default result, and then show the dialog modally.
    ''' The result is read only after the form closes.
    ''' </summary>
    Public Shared Function Show(ByVal strText As String, _
                                Optional ByVal strCaption As String = "", _
                                Optional ByVal rBtn As RudeButton = RudeButton.RB_OKCancel) As RMBReturnValue
        RudeMessage = strText
        Caption = strCaption
        _rBtn = rBtn
        ' The button handlers set this. If the dialog is closed without a button, it stays
        ' RMB_Cancel.
        ButtonClicked = RMBReturnValue.RMB_Cancel
        CreateMessageBox()

        Return ButtonClicked
    End Function

    ''' <summary>
    ''' Measures the text at the label's font with wrapping at 260 pixels wide, then adds 30 pixels
    ''' of width. Text measuring 200 by 40 gives a Size of 230 by 40, and CInt rounds any fractions.
    ''' </summary>
    Private Shared Function GetLabelSize(ByVal strText As String) As Size
        Dim g As Graphics = _lbl.CreateGraphics()
        Dim strFormat As New StringFormat()
        Dim sngHeight As Single
        Dim sngWidth As Single

        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center

        Dim mySize As SizeF = g.MeasureString(strText, _lbl.Font, 260, strFormat)
        strFormat.Dispose()
        g.Dispose()

        sngHeight = mySize.Height
        sngWidth = mySize.Width + 30

        Return New Size(CInt(sngWidth), CInt(sngHeight))
    End Function

    ''' <summary>
    ''' With a caption, an index from 0 to 4 is drawn. An even index (0, 2 or 4) returns that canned
    ''' caption in upper case. An odd index returns the caller's caption followed by ", you" and a
    ''' random noun. With no caption, the result is a random noun in upper case.
    ''' </summary>
    Private Shared Function GetRudeCaption() As String
        If Caption <> "" Then
            InitializeRudeCaptions()
            Dim myRand As New MyRandom
            Dim index As Integer = myRand.Next(0, _intRudeCaptionsUBound + 1)
            If index Mod 2 = 0 Then
                Return RudeCaptionStrings(index).ToUpper()
            Else
                Return Caption & ", you " & GetRudeNoun()
            End If
        Else
            Return GetRudeNoun().ToUpper()
        End If
    End Function

    Private Shared Function GetRudeImage() As Image
        Dim bm As Bitmap
        ' GetCallingAssembly gives the assembly of the method that called GetRudeImage, which is
        ' CreateMessageBox here. Its simple name is used as the prefix of the resource name.
        Dim _asm As System.Reflection.Assembly = System.Reflection.Assembly.GetCallingAssembly
        Dim _namespaceName As String = _asm.GetName().Name.ToString()
        Dim _filename As String = GetRandomPicName()
        Dim resStream As Stream = _asm.GetManifestResourceStream(_namespaceName + "." + _filename)

        ' If no resource has that name, bm stays Nothing and the picture box shows no image.
        If Not resStream Is Nothing Then
            ' A Bitmap read from a stream needs the stream for its whole life, so a copy is kept
            ' and the stream is closed.
            Using streamBitmap As New Bitmap(resStream)
                bm = New Bitmap(streamBitmap)
            End Using
            resStream.Close()
        End If
        Return bm
    End Function

    Private Shared Function GetRandomPicName() As String
        InitializeRudeImageStrings()
        Dim myRand As New MyRandom
        Dim index As Integer = myRand.Next(0, _intRudeImageStringsUBound + 1)
        Return RudeImageStrings(index)
    End Function

    Private Shared Function GetRudeMessage() As String
        Dim myRand As New MyRandom
        ' The index runs from 0 to 10. Even values index the canned list directly. Odd values
        ' build a sentence from the caller's text, for example "Save failed, SIR " followed by an
        ' upper-case adjective, an upper-case noun and a period.
        Dim index As Integer = myRand.Next(0, 11)
        If index Mod 2 = 0 Then
            InitializeRudeMessageStrings()
            Return RudeMessageStrings(index)
        Else
            Return RudeMessage & ", " & GetTitle().ToUpper() & " " & _
                    GetRudeAdjective().ToUpper() & " " & _
                    GetRudeNoun().ToUpper() & "."
        End If
    End Function

    ''' <summary>
    ''' Refills the adjective list and picks from 0 to its UBound inclusive. GetRudeNoun and
    ''' GetTitle work the same way on their own lists.
    ''' </summary>
    Private Shared Function GetRudeAdjective() As String
        InitializeRudeAdjectiveStrings()
        Dim myRand As New MyRandom
        Dim index As Integer = myRand.Next(0, _intRudeAdjectiveStringsUBound + 1)
        Return RudeAdjectiveStrings(index)
    End Function

    Private Shared Function GetRudeNoun() As String
        InitializeRudeNounStrings()
        Dim myRand As New MyRandom
        Dim index As Integer = myRand.Next(0, _intRudeNounStringsUBound + 1)
        Return RudeNounStrings(index)
    End Function

    Private Shared Function GetTitle() As String
        InitializeTitleStrings()

        Dim myRand As New MyRandom
        Dim index As Integer = myRand.Next(0, _intTitleStringsUBound + 1)
        Return TitleStrings(index)
    End Function
#End Region

#Region "Private Helpers"
    ''' <summary>
    ''' Layout runs in order. The label is sized first, the buttons are placed 25 pixels below its
    ''' bottom, and the form height comes from both. A label at top 8 and 40 high puts the buttons
    ''' at 73, and the height is 8+40+24+65=137, which is raised to the 150 minimum.
    ''' </summary>
    Private Shared Sub CreateMessageBox()

        With (_lbl)
            .Location = New Point(150, 8)
            .Name = "lblText"
            .Text = GetRudeMessage()
            .SendToBack()
            .AutoSize = False
            .Size = GetLabelSize(.Text)
            .Visible = True
        End With

        With (_btn1)
            .Location = New Point(160, _lbl.Top + _lbl.Height + 25)
            .Name = "Button1"
            .Size = New Size(72, 24)
            ' The first button reads OK for RB_OKCancel and Yes for every other button set.
            If _rBtn = RudeButton.RB_OKCancel Then
                .Text = "OK"
            Else
                .Text = "Yes"
            End If
        End With

        With (_btn2)
            .Location = New Point(160 + _btn1.Width + 10, _lbl.Top + _lbl.Height + 25)
            .Name = "Button2"
            .Size = New Size(72, 24)
            ' Under RB_YesYes, the second button also reads Yes.
            If _rBtn = RudeButton.RB_OKCancel Then
                .Text = "Cancel"
            ElseIf _rBtn = RudeButton.RB_YesNo Then
                .Text = "No"
            Else
                .Text = "Yes"
            End If
        End With

        With (_pic)
            .Location = New Point(24, 16)
            .Size = New Size(100, 100)
            ' The image from the previous Show call is disposed only after the new one is
            ' assigned, so the picture box never holds a disposed image.
            Dim oldImage As Image = .Image
            .Image = GetRudeImage()
            If oldImage IsNot Nothing Then oldImage.Dispose()
        End With

        With (_msgBox)
            .AutoScale = False
            .CausesValidation = False
            ' IIf evaluates both branches and returns Object, which is converted to Integer for
            ' Height. A label 200 high gives 8+200+24+65=297.
            .Height = IIf(_lbl.Top + _lbl.Height + _btn1.Height + 65 > _intDefaultHeight, _lbl.Top + _lbl.Height + _btn1.Height + 65, _intDefaultHeight)
            .Width = 500
            .FormBorderStyle = FormBorderStyle.FixedToolWindow
            .MaximizeBox = False
            .Name = "RudeMsgBox"
            .Text = GetRudeCaption()
            .ShowInTaskbar = False
            .Controls.Add(_lbl)
            .Controls.Add(_btn1)
            .Controls.Add(_btn2)
            .Controls.Add(_pic)

            ' The label is sent to the back again after it is added, so the buttons and picture
            ' draw over it wherever their bounds overlap.
            _lbl.SendToBack()
            .StartPosition = FormStartPosition.CenterScreen

            ' ShowDialog returns only after a click handler or the close box closes the form, so a
            ' clicked button has set ButtonClicked before Show reads it.
            .ShowDialog(Nothing)
        End With

    End Sub

    Private Shared Sub InitializeRudeCaptions()
        ' The bound is set before ReDim, so the array holds the bound plus 1 entries, here 5. The
        ' same holds in each Initialize* sub.
        _intRudeCaptionsUBound = 4
        ReDim RudeCaptionStrings(_intRudeCaptionsUBound)

        RudeCaptionStrings(0) = "Look what you just did!"
        RudeCaptionStrings(1) = "Dear Loser..."
        RudeCaptionStrings(2) = "pwnd"
        RudeCaptionStrings(3) = "Sandpaper"
        RudeCaptionStrings(4) = "Announcement for Idiots:"
    End Sub

    Private Shared Sub InitializeRudeImageStrings()
        _intRudeImageStringsUBound = 12
        ReDim RudeImageStrings(_intRudeImageStringsUBound)

        RudeImageStrings(0) = "loser.jpg"
        RudeImageStrings(1) = "middle_finger.jpg"
        RudeImageStrings(2) = "n00b.jpg"
        RudeImageStrings(3) = "n00b2.jpg"
        RudeImageStrings(4) = "poo.jpg"
        RudeImageStrings(5) = "pwnd1.jpg"
        RudeImageStrings(6) = "stfu1.jpg"
        RudeImageStrings(7) = "stfu2.jpg"
        RudeImageStrings(8) = "biotch.jpg"
        RudeImageStrings(9) = "dumbass.jpg"
        RudeImageStrings(10) = "dumbass2.jpg"
        RudeImageStrings(11) = "idiot.jpg"
        RudeImageStrings(12) = "idiot2.jpg"
    End Sub

    Private Shared Sub InitializeRudeMessageStrings()
        _intRudeMessageStringsUBound = 21
        ReDim RudeMessageStrings(_intRudeMessageStringsUBound)

        RudeMessageStrings(0) = "Yo momma's so FAT32, she can't even read NTFS."
        RudeMessageStrings(1) = "Are you really this stupid, or do you practice to annoy people?"
        RudeMessageStrings(2) = "If your face had Welcome written on it, it would make a perfect doormat"
        RudeMessageStrings(3) = "If I throw you a stick, will you go away?"
        RudeMessageStrings(4) = "Woof woof.  Understood?"
        RudeMessageStrings(5) = "Oh look, there goes my attention..."
        RudeMessageStrings(6) = "Your mom is so fat that when people ask her to play touch football, she's the field."
        RudeMessageStrings(7) = "If I had a dime for every time you did something stupid, YOU would be this messagebox."
        RudeMessageStrings(8) = "Huh?  Where the hell did my text go?"
        RudeMessageStrings(9) = "Your mom's so stupid, she stole free bread."
        RudeMessageStrings(10) = "You look familiar... have I seen you in the zoo before?"
        ' The time is taken when the list is filled, and the list is refilled on each even-branch
        ' call of GetRudeMessage.
        RudeMessageStrings(11) = "Whatever you had to say wasn't worth it at all, so here's the time: " & Now.ToShortTimeString
        RudeMessageStrings(12) = "You do the work of three men... Larry, Curly and Moe."
        RudeMessageStrings(13) = "Yo momma's so ugly that if ugly were bricks she'd have her own projects."
        RudeMessageStrings(14) = "Yo momma's so ugly she made an onion cry."
        RudeMessageStrings(15) = "j00 is t3h N00b!"
        RudeMessageStrings(16) = "Yo momma's so ugly she tried to take a bath the water jumped out!"
        RudeMessageStrings(17) = "Yo momma's so ugly she turned Medusa to stone!"
        RudeMessageStrings(18) = "Yo momma's so ugly that your father takes her to work with him so that he doesn't have to kiss her goodbye."
        RudeMessageStrings(19) = "Your mom痴 so ugly, she looks like you"
        RudeMessageStrings(20) = "Your mom's twice the man you are"
        RudeMessageStrings(21) = "Clicking OK won't solve any of your inane problems.  Neither will cancel."
    End Sub

    Private Shared Sub InitializeRudeAdjectiveStrings()
        _intRudeAdjectiveStringsUBound = 11
        ReDim RudeAdjectiveStrings(_intRudeAdjectiveStringsUBound)

        RudeAdjectiveStrings(0) = "beaver raping"
        RudeAdjectiveStrings(1) = "radioactive"
        RudeAdjectiveStrings(2) = "gluttonous"
        RudeAdjectiveStrings(3) = "anal"
        RudeAdjectiveStrings(4) = "sexually corrupt"
        RudeAdjectiveStrings(5) = "insipid"
        RudeAdjectiveStrings(6) = "paedophilic"
        RudeAdjectiveStrings(7) = "snot munching"
        RudeAdjectiveStrings(8) = "discomforted"
        RudeAdjectiveStrings(9) = "perpetually intellectually redundant"
        RudeAdjectiveStrings(10) = "window abusing"
        RudeAdjectiveStrings(11) = "salamander pimping"

    End Sub

    Private Shared Sub InitializeRudeNounStrings()
        _intRudeNounStringsUBound = 11
        ReDim RudeNounStrings(_intRudeNounStringsUBound)

        RudeNounStrings(0) = "blanket orangutang"
        RudeNounStrings(1) = "orthopaedic surgeon"
        RudeNounStrings(2) = "semen retailer"
        RudeNounStrings(3) = "building humper"
        RudeNounStrings(4) = "poo"
        RudeNounStrings(5) = "pile of cow dung"
        RudeNounStrings(6) = "underevolved ostrich"
        RudeNounStrings(7) = "elephant's testicular grime"
        RudeNounStrings(8) = "equilateral triangle"
        RudeNounStrings(9) = "pensi piercer"
        RudeNounStrings(10) = "mosquito lover"
        RudeNounStrings(11) = "belgium"
    End Sub

    Private Shared Sub InitializeTitleStrings()
        _intTitleStringsUBound = 4
        ReDim TitleStrings(_intTitleStringsUBound)

        TitleStrings(0) = "Mr."
        TitleStrings(1) = "you"
        TitleStrings(2) = "Oh"
        TitleStrings(3) = "Sir"
        TitleStrings(4) = "Miss"
    End Sub

#End Region

    'button events
    Private Shared Sub _btn1_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles _btn1.Click
        ' Maps the first button to the result for the active button set. Close then ends
        ' ShowDialog, which returns control to Show.
        If _rBtn = RudeButton.RB_OKCancel Then
            ButtonClicked = RMBReturnValue.RMB_OK
        End If
        If _rBtn = RudeButton.RB_YesNo Then
            ButtonClicked = RMBReturnValue.RMB_Yes
        End If
        If _rBtn = RudeButton.RB_YesYes Then
            ButtonClicked = RMBReturnValue.RMB_Yes
        End If
        _msgBox.Close()
    End Sub
    Private Shared Sub _btn2_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles _btn2.Click
        ' Under RB_YesYes, this button also returns RMB_Yes, so both buttons give the same result.
        If _rBtn = RudeButton.RB_OKCancel Then
            ButtonClicked = RMBReturnValue.RMB_Cancel
        End If
        If _rBtn = RudeButton.RB_YesNo Then
            ButtonClicked = RMBReturnValue.RMB_No
        End If
        If _rBtn = RudeButton.RB_YesYes Then
            ButtonClicked = RMBReturnValue.RMB_Yes
        End If
        _msgBox.Close()
    End Sub
End Class
