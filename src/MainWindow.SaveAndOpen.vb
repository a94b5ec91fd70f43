Imports System
Imports System.Windows.Controls
Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Both the save and open dialogs use this filter, so a saved profile can be found again when
    ''' opening; text files are the default choice.
    ''' </summary>
    Private Const ProfileFilter As String = "Text files (*.txt)|*.txt|All files (*.*)|*.*"

    ''' <summary>
    ''' Writes one "Name = value" line for each setting whose Save to profile box is ticked, in the
    ''' order ReadandApplyProfile reads them. The fonts come last: smoothing, the Include lines of
    ''' the fonts added, the spacing (after the includes, which would set it), then the selected
    ''' font of each list.
    ''' </summary>
    Private Sub Button_Save_Click() Handles Button_Save.Click
        Dim dialog As New SaveFileDialog With {.Filter = ProfileFilter}
        ' ShowDialog returns a nullable Boolean, so both a cancel (False) and a close with no
        ' result (Nothing) return here without touching the profile text.
        If dialog.ShowDialog() <> True Then
            Return
        End If
        ' SaveProfileText is shared with Button_Open_Click, which loads a file into it before
        ' applying it, so it is cleared here to drop any earlier text.
        SaveProfileText = ""
        ' Combo boxes save their SelectedIndex and text boxes their raw Text; for example, a
        ' ticked CBox_MCU with index 2 adds the line "CB_MCU = 2".
        AddProfileLine(CBox_MCU, "CB_MCU", CB_MCU.SelectedIndex)
        AddProfileLine(CBox_EPD_IC, "CB_EPD_IC", CB_EPD_IC.SelectedIndex)
        AddProfileLine(CBox_EPD_Width, "TB_EPD_Width", TB_EPD_Width.Text)
        AddProfileLine(CBox_EPD_Height, "TB_EPD_Height", TB_EPD_Height.Text)
        AddProfileLine(CBox_WOffset, "TB_Width_Offset", TB_Width_Offset.Text)
        AddProfileLine(CBox_HOffset, "TB_Height_Offset", TB_Height_Offset.Text)
        AddProfileLine(CBox_EPD_Type, "CB_EPD_Type", CB_EPD_Type.SelectedIndex)
        AddProfileLine(CBox_FrameBuffer, "CB_FrameBuffer", CB_FrameBuffer.SelectedIndex)
        AddProfileLine(CBox_EPD_COM, "CB_EPD_COM", CB_EPD_COM.SelectedIndex)
        AddProfileLine(CBox_EPD_RST, "TB_EPD_RST", TB_EPD_RST.Text)
        AddProfileLine(CBox_EPD_CS, "TB_EPD_CS", TB_EPD_CS.Text)
        AddProfileLine(CBox_EPD_DC, "TB_EPD_DC", TB_EPD_DC.Text)
        AddProfileLine(CBox_EPD_SDA, "TB_EPD_SDA", TB_EPD_SDA.Text)
        AddProfileLine(CBox_EPD_SCL, "TB_EPD_SCL", TB_EPD_SCL.Text)
        AddProfileLine(CBox_EPD_BUSY, "TB_EPD_BUSY", TB_EPD_BUSY.Text)
        AddProfileLine(CBox_BUSYIDLE, "CB_Busy_Idle", CB_Busy_Idle.SelectedIndex)
        AddProfileLine(CBox_SRAM, "CB_SRAM_IC", CB_SRAM_IC.SelectedIndex)
        AddProfileLine(CBox_SRAM_COM, "CB_SRAM_COM", CB_SRAM_COM.SelectedIndex)
        AddProfileLine(CBox_SRAM_CS, "TB_SRAM_CS", TB_SRAM_CS.Text)
        AddProfileLine(CBox_SRAM_MOSI, "TB_SRAM_MOSI", TB_SRAM_MOSI.Text)
        AddProfileLine(CBox_SRAM_MISO, "TB_SRAM_MISO", TB_SRAM_MISO.Text)
        AddProfileLine(CBox_SRAM_SCLK, "TB_SRAM_SCLK", TB_SRAM_SCLK.Text)
        AddProfileLine(CBox_AddressSize, "TB_SRAM_AddressSize", TB_SRAM_AddressSize.Text)
        AddProfileLine(CBox_Smooth, "CB_Font_Smooth", CB_Font_Smooth.SelectedIndex)
        ' Each entry is a whole Include line already, or empty for a font not added.
        SaveProfileText = SaveProfileText & String.Concat(SndFontFileNameArray) & String.Concat(BdfFontFileNameArray)
        AddProfileLine(CBox_HSpace, "TB_Font_H_Space", TB_Font_H_Space.Text)
        AddProfileLine(CBox_VSpace, "TB_Font_V_Space", TB_Font_V_Space.Text)
        ' These two lines are written whatever the boxes say, so every saved profile ends with
        ' both font indexes.
        SaveProfileText = SaveProfileText & "CB_Font_SND = " & CB_Font_SND.SelectedIndex & Environment.NewLine
        SaveProfileText = SaveProfileText & "CB_Font_BDF = " & CB_Font_BDF.SelectedIndex & Environment.NewLine
        ' WriteAllText replaces any file already at the chosen path.
        IO.File.WriteAllText(dialog.FileName, SaveProfileText)
    End Sub

    ''' <summary>
    ''' Value is an Object so that indexes and texts share one helper; the &amp; operator turns it
    ''' into text, so an empty selection's index of -1 is written as "-1".
    ''' </summary>
    Private Sub AddProfileLine(box As CheckBox, name As String, value As Object)
        ' IsChecked is nullable, so a box that is unticked or indeterminate adds nothing.
        If box.IsChecked = True Then
            SaveProfileText = SaveProfileText & name & " = " & value & Environment.NewLine
        End If
    End Sub

    Private Sub Button_Open_Click() Handles Button_Open.Click
        Dim dialog As New OpenFileDialog With {.Filter = ProfileFilter}
        If dialog.ShowDialog() = True Then
            ' The file's whole text replaces SaveProfileText, and ReadandApplyProfile then works
            ' from it; a cancelled dialog leaves both the text and the settings as they were.
            SaveProfileText = IO.File.ReadAllText(dialog.FileName)
            ReadandApplyProfile()
        End If
    End Sub
End Class
