' Restores the window's settings from a saved profile text and manages the SND and BDF font sets
' that feed the generated output. ReadandApplyProfile clears both font sets, then walks the
' profile line by line. It writes each recognised value into its control and calls that control's
' handler, and it replays each font Include line through AddFontSnd or AddFontBdf. Those two
' toggle a font in or out of per-font arrays indexed like the font lists. The SND path also reads
' the font file to keep the largest height and width in the spacing boxes, and can draw the glyphs
' in a separate window kept in GlyphWindow. The remaining handlers copy the output, close the
' glyph window and strike through option labels.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class MainWindow
    Inherits Global.System.Windows.Window

    Public Sub ReadandApplyProfile()

        ' Lines end with Environment.NewLine, and RemoveEmptyEntries drops blank lines, so a
        ' profile of only blank lines just leaves both font sets cleared.
        Dim lines As String() = SaveProfileText.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        ' Both font sets are cleared first so that each Include line below adds its font from a
        ' known empty state; a font named in two Include lines is toggled back off by the second.
        ' The arrays are sized from the list counts, so the font lists must already be filled.
        ResetFontSnd()
        ResetFontBdf()
        ' Keys are found with Contains and tested in this order, and only the first key found on a
        ' line is applied, so a new key that contains an existing one must come before it. Lines
        ' apply in file order and later ones can depend on earlier ones: the EPD IC chosen decides
        ' the IC-specific font include, the smoothing choice is read when a font is added, and a
        ' spacing value is overwritten by any SND font added after it.
        For Each line As String In lines
        ''''''''''''''''''''''''''''''Micro Controller'''''''''''''''''''''''''''''''''''
            If line.Contains("CB_MCU") Then
                ' Takes the first integer after an equals sign, optionally negative: "CB_MCU = 2"
                ' gives 2, and "= -1" gives -1, which leaves the list with no selection. A line
                ' with no digits after the sign is skipped, and digits beyond Integer's range make
                ' Integer.Parse throw OverflowException.
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_MCU.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    ' The handler is called directly because setting SelectedIndex to the value it
                    ' already has raises no SelectionChanged, and the dependent settings would
                    ' then not be refreshed.
                    CB_MCU_SelectionChangedHandel
                End If

            '''''''''''''''''''''''''''''''''EPD IC'''''''''''''''''''''''''''''''''''
            ElseIf line.Contains("CB_EPD_IC") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_EPD_IC.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_EPD_IC_SelectionChangedHandle()
                End If
            ElseIf line.Contains("TB_EPD_Width") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_EPD_Width.Text = match.Groups(1).Value
                    TB_EPD_Width_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_EPD_Height") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_EPD_Height.Text = match.Groups(1).Value
                    TB_EPD_Height_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_Width_Offset") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_Width_Offset.Text = match.Groups(1).Value
                    TB_Width_Offset_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_Height_Offset") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_Height_Offset.Text = match.Groups(1).Value
                    TB_Height_Offset_TextChangedHandle()
                End If
            ElseIf line.Contains("CB_EPD_Type") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_EPD_Type.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_EPD_Type_SelectionChangedHandle()
                End If
            ElseIf line.Contains("CB_FrameBuffer") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_FrameBuffer.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_FrameBuffer_SelectionChangedHandle()
                End If
            ElseIf line.Contains("CB_EPD_COM") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_EPD_COM.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_EPD_COM_SelectionChangedHandle()
                End If
            ElseIf line.Contains("TB_EPD_RST") Then
                ' Pin fields keep the whole rest of the line after the first equals sign, with
                ' leading spaces dropped but trailing ones kept: "TB_EPD_RST = P1.2" gives "P1.2".
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_EPD_RST.Text = match.Groups(1).Value
                    TB_EPD_RST_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_EPD_CS") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_EPD_CS.Text = match.Groups(1).Value
                    TB_EPD_CS_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_EPD_DC") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_EPD_DC.Text = match.Groups(1).Value
                    TB_EPD_DC_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_EPD_SDA") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_EPD_SDA.Text = match.Groups(1).Value
                    TB_EPD_SDA_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_EPD_SCL") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_EPD_SCL.Text = match.Groups(1).Value
                    TB_EPD_SCL_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_EPD_BUSY") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_EPD_BUSY.Text = match.Groups(1).Value
                    TB_EPD_BUSY_TextChangedHandle()
                End If
            ElseIf line.Contains("CB_Busy_Idle") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Busy_Idle.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_Busy_Idle_SelectionChangedHandle()
                End If
                '''''''''''''''''''''''''''''''SRAM'''''''''''''''''''''''''''''''''''''
            ElseIf line.Contains("CB_SRAM_IC") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_SRAM_IC.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_SRAM_IC_SelectionChangedHandle()
                End If
            ElseIf line.Contains("CB_SRAM_COM") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_SRAM_COM.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_SRAM_COM_SelectionChangedHandle()
                End If
            ElseIf line.Contains("TB_SRAM_CS") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_SRAM_CS.Text = match.Groups(1).Value
                    TB_SRAM_CS_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_SRAM_MOSI") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_SRAM_MOSI.Text = match.Groups(1).Value
                    TB_SRAM_MOSI_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_SRAM_MISO") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_SRAM_MISO.Text = match.Groups(1).Value
                    TB_SRAM_MISO_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_SRAM_SCLK") Then
                Dim match As Match = Regex.Match(line, "=\s*(.+)$")
                If match.Success Then
                    TB_SRAM_SCLK.Text = match.Groups(1).Value
                    TB_SRAM_SCLK_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_SRAM_AddressSize") Then
                ' The address size is numeric, so only the digits are copied, unlike the pin
                ' fields above.
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_SRAM_AddressSize.Text = match.Groups(1).Value
                    TB_SRAM_AddressSize_TextChangedHandle()
                End If

                '''''''''''''''''''''''''''''''''''FONTS'''''''''''''''''''''''''''''''''
            ElseIf line.Contains("CB_Font_SND") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Font_SND.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    ' Setting SelectedIndex already raises this handler through its Handles clause
                    ' when the index changes, so in that case it runs twice, and with the preview
                    ' box checked the glyph window is drawn again.
                    CB_Font_SND_SelectionHandle()
                End If
            ElseIf line.Contains("CB_Font_Smooth") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Font_Smooth.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_Font_Smooth_DropDownHandle()
                End If
            ElseIf line.Contains("TB_Font_H_Space") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_Font_H_Space.Text = match.Groups(1).Value
                    TB_Font_H_Space_TextChangedHandle()
                End If
            ElseIf line.Contains("TB_Font_V_Space") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    TB_Font_V_Space.Text = match.Groups(1).Value
                    TB_Font_V_Space_TextChangedHandle()
                End If

            ElseIf line.Contains("CB_Font_BDF") Then
                Dim match As Match = Regex.Match(line, "=\s*(-?\d+)")
                If match.Success Then
                    CB_Font_BDF.SelectedIndex = Integer.Parse(match.Groups(1).Value)
                    CB_Font_BDF_SelectionHandle()
                End If
            End If

            '''''''''''''''''''''''''''''Handle includes'''''''''''''''''''''''''''''''''''
            If line.Trim().StartsWith("Include", StringComparison.OrdinalIgnoreCase) Then
                ' Only files in the SND or BDF folders match: a line naming
                ' "TftLib\Fonts\SND\Small8.inc" gives SND and Small8.inc. The IC-specific include
                ' "TftLib\Fonts\FontSND_..." has no folder after Fonts\ and is skipped, since the
                ' first add rebuilds it.
                Dim match As Match = Regex.Match(line, "Fonts\\(SND|BDF)\\([^""]+\.inc)""")
                If match.Success Then
                    Dim type As String = match.Groups(1).Value
                    Dim filename As String = match.Groups(2).Value


                    If type = "SND" Then
                        ' Selecting by file name makes AddFontSnd act on that font. It does
                        ' nothing unless TftUsed is already 1 when this line is read, so that
                        ' state must come from earlier lines or earlier use of the window.
                        CB_Font_SND.SelectedItem = filename
                        AddFontSnd()
                    ElseIf type = "BDF" Then
                        CB_Font_BDF.SelectedItem = filename
                        AddFontBdf()

                    End If
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Adds the selected SND font, or removes it when it is added already; "None" clears every SND
    ''' font. Opening a profile and the Add button both come here.
    ''' </summary>
    Private Sub AddFontSnd()
        ' Font lines are only changed while TftUsed is 1; otherwise the call, and an Include line
        ' in a profile, has no effect.
        If TftUsed = 1 Then
            ' Index 0 clears every SND font instead of toggling a single entry; with no
            ' selection (a profile's font file missing from the list) nothing changes.
            If CB_Font_SND.SelectedIndex = 0 Then
                ResetFontSnd()
            ElseIf CB_Font_SND.SelectedIndex > 0 Then
                ' SndFontAddedArray holds 1 for each font in the set, so the same call adds or
                ' removes, while SndFontUsed counts the marked entries.
                If (SndFontAddedArray(CB_Font_SND.SelectedIndex) = 0) Then
                    ' The header text and IC-specific include are written when the set goes from
                    ' empty to one font, so they use the EPD IC selected at that moment.
                    If SndFontUsed = 0 Then
                        CB_Font_SND_Text = "'=============== SND FONT ===================" & vbCrLf
                        CB_Font_SND_Text = CB_Font_SND_Text & "$define FontSNDUsed          1" & vbCrLf
                        SetSndFontSystemIncludeIcSpecific()
                    End If
                    ' Reads the font file now; a missing or malformed file throws here, before the
                    ' font is counted or marked as added.
                    GetSndFontMaxValues()
                    ' The smoothing define follows the smoothing list at the time of each add,
                    ' index 0 giving 0 and any other index 1, so the last add decides it.
                    If (CB_Font_Smooth.SelectedIndex = 0) Then
                        CB_Font_Smooth_Text = "$define FontSmooth           0" & vbCrLf
                    Else
                        CB_Font_Smooth_Text = "$define FontSmooth           1" & vbCrLf
                    End If

                    ' Each added font keeps its own Include line at its list index, e.g.
                    ' Small8.inc at index 3 gets an Include of "TftLib\Fonts\SND\Small8.inc", the
                    ' form ReadandApplyProfile reads back.
                    SndFontFileNameArray(CB_Font_SND.SelectedIndex) = "Include                      " & """" & "TftLib\Fonts\SND\" & CB_Font_SND.SelectedItem & """" & vbCrLf

                    SndFontUsed = SndFontUsed + 1
                    SndFontAddedArray(CB_Font_SND.SelectedIndex) = 1
                Else
                    ' Removing zeroes the font's height and width so SetSndFontMaxValues takes the
                    ' largest of the remaining fonts: heights 8 and 16 drop back to 8 when the 16
                    ' is removed, and to 0 when none is left.
                    SndFontFileNameArray(CB_Font_SND.SelectedIndex) = ""
                    SndFontUsed = SndFontUsed - 1
                    SndFontAddedArray(CB_Font_SND.SelectedIndex) = 0
                    SndFontMaxHeightArray(CB_Font_SND.SelectedIndex) = 0
                    SndFontMaxWidthArray(CB_Font_SND.SelectedIndex) = 0
                    SetSndFontMaxValues()
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Adds the selected BDF font, or removes it when it is added already; "None" clears every BDF
    ''' font.
    ''' </summary>
    Private Sub AddFontBdf()
        ' Same toggle as AddFontSnd, but BDF fonts keep no sizes, so no file is read and the
        ' spacing boxes are left alone.
        If TftUsed = 1 Then
            If CB_Font_BDF.SelectedIndex = 0 Then
                ResetFontBdf()
            ElseIf CB_Font_BDF.SelectedIndex > 0 Then
                If (BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 0) Then
                    If BdfFontUsed = 0 Then
                        CB_Font_BDF_Text = "'=============== BDF FONT ===================" & vbCrLf
                        CB_Font_BDF_Text = CB_Font_BDF_Text & "$define FontBDFUsed          1" & vbCrLf
                        SetBdfFontSystemIncludeIcSpecific()
                    End If
                    BdfFontFileNameArray(CB_Font_BDF.SelectedIndex) = "Include                      " & """" & "TftLib\Fonts\BDF\" & CB_Font_BDF.SelectedItem & """" & vbCrLf
                    BdfFontUsed = BdfFontUsed + 1
                    BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 1
                Else
                    BdfFontFileNameArray(CB_Font_BDF.SelectedIndex) = ""
                    BdfFontUsed = BdfFontUsed - 1
                    BdfFontAddedArray(CB_Font_BDF.SelectedIndex) = 0
                End If

            End If

        End If
    End Sub

    Private Sub Button_Font_Add_SND_Click() Handles Button_Font_Add_SND.Click
        AddFontSnd()
        ' The caption is worked out after the toggle, so it names what the next press will do.
        Button_Font_Add_SND.Content = FontAddCaption(CB_Font_SND, SndFontAddedArray)
        UpdateOutput()
    End Sub

    Private Sub Button_Font_Add_BDF_Click() Handles Button_Font_Add_BDF.Click
        AddFontBdf()
        Button_Font_Add_BDF.Content = FontAddCaption(CB_Font_BDF, BdfFontAddedArray)
        UpdateOutput()
    End Sub

    Private Sub Button_Clipboard_Click(sender As Object, e As RoutedEventArgs) Handles Button_Clipboard.Click
        Clipboard.SetText(TB_Output.Text)
        LB_Clipboard.Content = "Done"
        ' A new one-shot timer is made on each click: it stops itself on its first tick two
        ' seconds later and puts the label text back. Several quick clicks give several timers,
        ' and each one resets the label.
        Dim timer As New System.Windows.Threading.DispatcherTimer()
        timer.Interval = TimeSpan.FromSeconds(2)
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   LB_Clipboard.Content = "Copy to Clipboard"
                               End Sub
        timer.Start()
    End Sub

    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
        ' Close Glyphcanvas window if it's open
        If Not GlyphWindow Is Nothing Then
            GlyphWindow.Close()
        End If
    End Sub

    Private Sub SetStrikethrough(cb As CheckBox, isStruck As Boolean)
        ' Get the current text (if content is a TextBlock, use its text)
        Dim txt As String
        ' Reading the text back from an existing TextBlock stops repeated calls from wrapping a
        ' TextBlock inside another; other content must not be Nothing, as ToString is called on
        ' it.
        If TypeOf cb.Content Is TextBlock Then
            txt = CType(cb.Content, TextBlock).Text
        Else
            txt = cb.Content.ToString()
        End If

        ' Create a new TextBlock to hold formatted text
        Dim tb As New TextBlock With {.Text = txt}

        ' When isStruck is False, a fresh TextBlock with no decorations is used, which is how an
        ' earlier strike-through is removed.
        If isStruck Then
            ' Create a strikethrough decoration with explicit settings
            Dim decoration As New TextDecoration()
            decoration.Location = TextDecorationLocation.Strikethrough
            decoration.PenOffset = -2   ' Adjust vertical offset as needed
            decoration.PenOffsetUnit = TextDecorationUnit.Pixel

            ' Create a new collection and add the decoration
            Dim decorations As New TextDecorationCollection()
            decorations.Add(decoration)

            ' Apply the decoration collection to the text block
            tb.TextDecorations = decorations
        End If

        ' Set the new content on the CheckBox
        cb.Content = tb
    End Sub




    ''' <summary>
    ''' Applies one strike state to every SRAM option label so the group is marked or unmarked
    ''' together; both branches cover the same seven boxes.
    ''' </summary>
    Public Sub StrikeSram(Bstrike As Boolean)
        If Bstrike = False Then
            SetStrikethrough(CBox_SRAM, False)
            SetStrikethrough(CBox_SRAM_COM, False)
            SetStrikethrough(CBox_SRAM_MOSI, False)
            SetStrikethrough(CBox_SRAM_SCLK, False)
            SetStrikethrough(CBox_SRAM_CS, False)
            SetStrikethrough(CBox_SRAM_MISO, False)
            SetStrikethrough(CBox_AddressSize, False)

        Else
            SetStrikethrough(CBox_SRAM, True)
            SetStrikethrough(CBox_SRAM_COM, True)
            SetStrikethrough(CBox_SRAM_MOSI, True)
            SetStrikethrough(CBox_SRAM_SCLK, True)
            SetStrikethrough(CBox_SRAM_CS, True)
            SetStrikethrough(CBox_SRAM_MISO, True)
            SetStrikethrough(CBox_AddressSize, True)
        End If
    End Sub

    ''' <summary>
    ''' Applies one strike state to the three font option labels: smoothing and the two spacing
    ''' values.
    ''' </summary>
    Public Sub StrikeFonts(Bstrike As Boolean)

        If Bstrike = False Then
            SetStrikethrough(CBox_Smooth, False)
            SetStrikethrough(CBox_HSpace, False)
            SetStrikethrough(CBox_VSpace, False)
        Else

            SetStrikethrough(CBox_Smooth, True)
            SetStrikethrough(CBox_HSpace, True)
            SetStrikethrough(CBox_VSpace, True)
        End If
    End Sub

    ''' <summary>
    ''' Removes every SND font: fresh arrays, one entry for each item of the list.
    ''' </summary>
    Public Sub ResetFontSnd()
        ' ReDim without Preserve gives zero-filled arrays, so every font is unmarked and every
        ' stored size is 0; the length is the list's item count, index 0 for None included.
        ReDim SndFontAddedArray(CB_Font_SND.Items.Count - 1)
        ReDim SndFontFileNameArray(CB_Font_SND.Items.Count - 1)
        ReDim SndFontMaxHeightArray(CB_Font_SND.Items.Count - 1)
        ReDim SndFontMaxWidthArray(CB_Font_SND.Items.Count - 1)
        SndFontUsed = 0
        SndMaxHeight = 0
        SndMaxWidth = 0
        ' The header and IC-specific include are emptied as well; the next add writes them again
        ' because SndFontUsed is 0.
        CB_Font_SND_Text = ""
        FontSndSystemIncludeText = ""
        UpdateOutput()
    End Sub

    Public Sub ResetFontBdf()
        ' Mirrors ResetFontSnd; BDF keeps no size arrays and no spacing values.
        ReDim BdfFontAddedArray(CB_Font_BDF.Items.Count - 1)
        ReDim BdfFontFileNameArray(CB_Font_BDF.Items.Count - 1)
        BdfFontUsed = 0
        CB_Font_BDF_Text = ""
        FontBdfSystemIncludeText = ""
        UpdateOutput()
    End Sub

    Public Sub SetSndFontSystemIncludeIcSpecific()
        ' Builds the include from the EPD IC list's selected item, so an item X gives
        ' "TftLib\Fonts\FontSND_X.inc". It is only called on the first add, so a later IC change
        ' does not update it here.
        FontSndSystemIncludeText = "Include                      " & """" & "TftLib\Fonts\FontSND_" & CB_EPD_IC.SelectedItem & ".inc" & """" & vbCrLf
    End Sub

    Public Sub SetBdfFontSystemIncludeIcSpecific()
        FontBdfSystemIncludeText = "Include                      " & """" & "TftLib\Fonts\FontBDF_" & CB_EPD_IC.SelectedItem & ".inc" & """" & vbCrLf
    End Sub

    ''' <summary>
    ''' Reads the numbers of every Data line of an SND font file in TftLib\Fonts\SND. The first
    ''' line holds the glyph height in pixels; each further line is one glyph: its width, then its
    ''' bytes column by column from the left, (height + 7) \ 8 bytes a column, bit 0 the top.
    ''' </summary>
    Private Function ReadSndFont(fileName As String) As List(Of Integer())
        Dim font As New List(Of Integer())
        ' FontFolder("SND") gives the folder, and ReadAllLines throws if the file is not there.
        For Each line As String In IO.File.ReadAllLines(IO.Path.Combine(FontFolder("SND"), fileName))
            ' Text after an apostrophe is a comment. CInt reads decimal and &H hex numbers.
            Dim code As String = line.Split("'"c)(0).Trim()
            If code.StartsWith("Data", StringComparison.OrdinalIgnoreCase) Then
                ' Substring(4) drops the word Data, and each comma-separated field must be a
                ' number, so an empty field, such as one after a trailing comma, makes CInt throw.
                ' Example: "Data 5, &H1F, 0" gives {5, 31, 0}.
                font.Add(code.Substring(4).Split(","c).Select(Function(number) CInt(number.Trim())).ToArray())
            End If
        Next
        Return font
    End Function

    ''' <summary>
    ''' Stores the height and the widest glyph of the selected SND font, then sets the spacing
    ''' from the largest of the fonts added.
    ''' </summary>
    Public Sub GetSndFontMaxValues()
        Dim font As List(Of Integer()) = ReadSndFont(CB_Font_SND.SelectedItem)
        ' The height is the first number of the first Data line; a file with no Data lines throws
        ' ArgumentOutOfRangeException here.
        SndFontMaxHeightArray(CB_Font_SND.SelectedIndex) = font(0)(0)
        ' The widest glyph is the largest first number among the glyph lines, so widths 5, 7 and 6
        ' give 7. A file with no glyph lines makes Max throw InvalidOperationException.
        SndFontMaxWidthArray(CB_Font_SND.SelectedIndex) = font.Skip(1).Max(Function(glyph) glyph(0))
        SetSndFontMaxValues()
    End Sub

    Private Sub SetSndFontMaxValues()
        ' Takes the largest over all fonts, not just the one just changed; removed fonts are
        ' zeroed and fonts never added stay 0.
        SndMaxHeight = SndFontMaxHeightArray.Max()
        ' Both spacing boxes are overwritten with these maxima, replacing any value typed in or
        ' read from a profile earlier, and the $define texts are built from the boxes' text.
        TB_Font_V_Space.Text = SndMaxHeight
        TB_Font_V_Space_Text = "$define FontMaxPixels        " & TB_Font_V_Space.Text & vbCrLf
        SndMaxWidth = SndFontMaxWidthArray.Max()
        TB_Font_H_Space.Text = SndMaxWidth
        TB_Font_H_Space_Text = "$define FontMaxSpace         " & TB_Font_H_Space.Text & vbCrLf
    End Sub

    ''' <summary>
    ''' The Add button clears the set for "None", removes a font already added, else adds it.
    ''' </summary>
    Private Function FontAddCaption(list As ComboBox, added As Byte()) As String
        ' A SelectedIndex of -1 (no selection) falls under this test with 0, so added is never
        ' indexed with -1.
        If list.SelectedIndex <= 0 Then
            Return "Clear"
        ElseIf added(list.SelectedIndex) = 1 Then
            Return "Remove"
        End If
        Return "Add"
    End Function

    ''' <summary>
    ''' Shows every glyph of the selected SND font in a new window, each font pixel as a square of
    ''' PixelSize screen pixels, glyphs side by side in rows.
    ''' </summary>
    Private Sub ShowSndFontGlyphs()
        Const PixelSize As Integer = 3
        Const RowWidth As Integer = 200
        ' Only one glyph window is kept: any earlier one is closed before GlyphWindow is replaced.
        If Not GlyphWindow Is Nothing Then
            GlyphWindow.Close()
        End If
        Dim font As List(Of Integer()) = ReadSndFont(CB_Font_SND.SelectedItem)
        Dim height As Integer = font(0)(0)
        ' Bytes per column round up to whole bytes: height 12 gives (12 + 7) \ 8 = 2, and height 8
        ' gives 1.
        Dim bytesPerColumn As Integer = (height + 7) \ 8
        Dim glyphCanvas As New Canvas With {.Background = Brushes.White, .Width = RowWidth * PixelSize}
        Dim x As Integer = 0
        Dim y As Integer = 0
        For Each glyph As Integer() In font.Skip(1)
            ' Glyphs go left to right with a 2 pixel gap; one that would pass RowWidth font pixels
            ' starts a new row height + 2 pixels lower.
            If x + glyph(0) > RowWidth Then
                x = 0
                y = y + height + 2
            End If
            For column As Integer = 0 To glyph(0) - 1
                For row As Integer = 0 To height - 1
                    ' The index skips the width entry and the earlier columns, then picks this
                    ' row's byte, and bit row Mod 8 is the pixel. With 2 bytes a column, column 2
                    ' row 10 reads glyph(1 + 4 + 1) = glyph(6), bit 2.
                    If ((glyph(1 + column * bytesPerColumn + row \ 8) >> (row Mod 8)) And 1) = 1 Then
                        Dim pixel As New Rectangle With {.Width = PixelSize, .Height = PixelSize, .Fill = Brushes.Black}
                        Canvas.SetLeft(pixel, (x + column) * PixelSize)
                        Canvas.SetTop(pixel, (y + row) * PixelSize)
                        glyphCanvas.Children.Add(pixel)
                    End If
                Next
            Next
            x = x + glyph(0) + 2
        Next
        ' The canvas is made tall enough for the last row, and the window sizes itself to the
        ' canvas.
        glyphCanvas.Height = (y + height) * PixelSize
        GlyphWindow = New Window With {.Title = CB_Font_SND.SelectedItem, .Content = glyphCanvas, .SizeToContent = SizeToContent.WidthAndHeight}
        GlyphWindow.Show()
    End Sub

    Public Sub CB_Font_SND_SelectionHandle() Handles CB_Font_SND.SelectionChanged
        Button_Font_Add_SND.Content = FontAddCaption(CB_Font_SND, SndFontAddedArray)
        ' Index 0 is None, so the preview is only drawn for a real font; this runs on every
        ' selection change, including those made while a profile is read.
        If Cb_Preview.IsChecked = True AndAlso CB_Font_SND.SelectedIndex > 0 Then
            ShowSndFontGlyphs()
        End If
        UpdateOutput()
    End Sub

    Public Sub CB_Font_BDF_SelectionHandle() Handles CB_Font_BDF.SelectionChanged
        ' BDF has no preview, so only the button caption and the output are refreshed.
        Button_Font_Add_BDF.Content = FontAddCaption(CB_Font_BDF, BdfFontAddedArray)
        UpdateOutput()
    End Sub

End Class

