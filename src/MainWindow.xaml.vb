Imports System.Windows
Imports System.Windows.Controls

Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' This stays Nothing until assigned. Mutex is IDisposable, and only the thread that acquired
    ''' it may call ReleaseMutex.
    ''' </summary>
    Private objMutex As System.Threading.Mutex
    Private version As Double

    ''' <summary>
    ''' Holds the block that UpdateOutput assembles. It is rebuilt from the start on every call, so
    ''' nothing appended here survives to the next update.
    ''' </summary>
    Private TextBoxOutputText As String

    ''' <summary>
    ''' String fields start as Nothing, not "". The &amp; operator treats Nothing as empty text, but
    ''' calling a member such as Length or Trim on it throws NullReferenceException.
    ''' </summary>
    Private CB_EPD_IC_Text As String
    ''' <summary>
    ''' Holds the Include line for the selected IC's driver file. UpdateOutput places it directly
    ''' after the main include line.
    ''' </summary>
    Private CB_EPD_IC_Driver0_Text As String
    Private CB_EPD_IC_Driver01_Text As String
    Private CB_EPD_IC_Driver1_Text As String
    Private CB_EPD_IC_Driver2_Text As String
    Private CB_EPD_IC_Driver3_Text As String
    Private CB_EPD_IC_Driver31_Text As String
    Private CB_EPD_IC_Driver4_Text As String
    ''' <summary>
    ''' Like the other setting fields, this holds one finished line ending in vbCrLf, built by its
    ''' control's handler. Until that handler runs it is Nothing, which the &amp; operator joins as
    ''' no text.
    ''' </summary>
    Private CB_MCU_Text As String
    Private TB_EPD_Width_Text As String
    Private TB_EPD_Height_Text As String
    Private TB_Width_Offset_Text As String
    Private TB_Height_Offset_Text As String
    Private CB_EPD_Type_Text As String
    Private CB_EPD_COM_Text As String
    Private TB_EPD_RST_Text As String
    Private TB_EPD_CS_Text As String
    Private TB_EPD_DC_Text As String
    Private TB_EPD_SDA_Text As String
    Private TB_EPD_SCL_Text As String
    Private TB_EPD_BUSY_Text As String
    Private CB_Busy_Idle_Text As String
    Private CB_SRAM_IC_Text As String
    Private CB_SRAM_COM_Text As String
    Private TB_SRAM_CS_Text As String
    Private TB_SRAM_MOSI_Text As String
    Private TB_SRAM_MISO_Text As String
    Private TB_SRAM_SCLK_Text As String
    Private TB_SRAM_AddressSize_Text As String
    Private CB_SD_Card_Text As String
    Private CB_SD_COM_Text As String
    Private TB_SD_CS_Text As String
    Private TB_SD_MOSI_Text As String
    Private TB_SD_MISO_Text As String
    Private TB_SD_SCLK_Text As String
    Private CB_SD_FAT_Text As String
    Private SD_Include As String
    Private CB_FrameBuffer_Text As String
    Private CB_TFT_Shapes_Text As String
    Private CB_MEM_Text As String
    Private CB_MEM_COM_Text As String
    Private TB_MEM_CS_Text As String
    Private TB_MEM_MOSI_Text As String
    Private TB_MEM_MISO_Text As String
    Private TB_MEM_SCLK_Text As String
    Private TB_MEM_Page_Size_Text As String
    Private TB_MEM_Sector_Size_Text As String
    Private TB_MEM_Sector_Count_Text As String
    Private TB_MEM_File_Count_Text As String
    Private TB_MEM_Write_Delay_Text As String
    Private CB_Font_SND_Text As String
    Private CB_Font_BDF_Text As String
    Private CB_Font_Smooth_Text As String


    ''' <summary>
    ''' Set once at load, before any default selection triggers UpdateOutput. It is always emitted
    ''' as the first line of the INCLUDE section.
    ''' </summary>
    Private MainIncludeText As String
    ''' <summary>
    ''' Assigned whenever a frame buffer is chosen, and left in place if None is chosen afterwards.
    ''' UpdateOutput emits it only while TftUsed is 1.
    ''' </summary>
    Private TftIncludeText As String
    Private TouchIncludeText As String
    Private MemoryIncludeText As String
    Private MemoryDeviceIncludeText As String
    Private SdCardIncludeText As String
    ''' <summary>
    ''' Holds the Fat.inc or Raw.inc line picked by the SD_FAT selection. It is emitted after
    ''' SdCardDeviceIncludeText, and only while an SD card is selected.
    ''' </summary>
    Private SdCardFatRawIncludeText As String
    Private SdCardDeviceIncludeText As String
    ''' <summary>
    ''' Emitted, followed by the SND font file lines, only while SndFontUsed is above 0.
    ''' </summary>
    Private FontSndSystemIncludeText As String
    Private FontBdfSystemIncludeText As String

    ''' <summary>
    ''' These font spacing lines are written only while SndFontUsed is above 0. They stay built here
    ''' when fonts drop out, so they return unchanged once a font is counted again.
    ''' </summary>
    Private TB_Font_H_Space_Text As String
    Private TB_Font_V_Space_Text As String

    Private SaveProfileText As String

    ''' <summary>
    ''' These counters start at 0.
    ''' </summary>
    Private SndFontUsed As Integer
    ''' <summary>
    ''' Byte fields hold only 0 to 255. With VB's default overflow checking, converting a larger or
    ''' negative value into them raises OverflowException rather than wrapping.
    ''' </summary>
    Private TftUsed As Byte
    Private SndMaxWidth As Byte
    Private SndMaxHeight As Byte
    ''' <summary>
    ''' These arrays are Nothing until allocated, so reading Length or indexing them first throws
    ''' NullReferenceException. ReDim Preserve can resize them, but only the last dimension.
    ''' </summary>
    Private SndFontAddedArray As Byte()
    ''' <summary>
    ''' UpdateOutput joins this array with String.Concat and no separator, so each entry has to
    ''' carry its own line ending for the includes to land on separate lines. Nothing entries add no
    ''' text.
    ''' </summary>
    Private SndFontFileNameArray As String()
    Private SndFontMaxHeightArray As Byte()
    Private SndFontMaxWidthArray As Byte()

    ''' <summary>
    ''' Any value above 0 adds both the BDF define line and the BDF includes. It also makes an IC
    ''' change refresh the BDF system include.
    ''' </summary>
    Private BdfFontUsed As Integer
    Private BdfFontAddedArray As Byte()
    ''' <summary>
    ''' UpdateOutput joins this the same way as SndFontFileNameArray, with no separator between
    ''' entries.
    ''' </summary>
    Private BdfFontFileNameArray As String()

    ''' <summary>
    ''' These flags start False when the window is constructed.
    ''' </summary>
    Private isUpdatingTextBoxes As Boolean
    Private UserChangingSND As Boolean
    Private UserChangingBDF As Boolean
    Private FileOpened As Boolean
    ''' <summary>
    ''' A WPF window that has been closed cannot be shown again, so any reuse after Close needs a
    ''' fresh instance here.
    ''' </summary>
    Private GlyphWindow As Window

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields, and the binding follows the field, so
    ''' assigning a new control moves its handlers over and assigning Nothing detaches them. Friend
    ''' makes them reachable from anywhere in the assembly.
    ''' </summary>
    Friend WithEvents CB_EPD_IC As ComboBox
    Friend WithEvents LB_EPD_IC As Label
    ''' <summary>
    ''' Receives the whole generated block. Every update replaces its Text, so anything typed into
    ''' it by hand is lost on the next setting change.
    ''' </summary>
    Friend WithEvents TB_Output As TextBox
    Friend WithEvents CB_EPD_COM As ComboBox
    Friend WithEvents LB_EPD_COM As Label
    Friend WithEvents LB_EPD_Width As Label
    Friend WithEvents TB_EPD_Width As TextBox
    Friend WithEvents LB_EPD_Height As Label
    Friend WithEvents TB_EPD_Height As TextBox
    Friend WithEvents LB_Width_Offset As Label
    Friend WithEvents TB_Width_Offset As TextBox
    Friend WithEvents LB_Height_Offset As Label
    Friend WithEvents TB_Height_Offset As TextBox
    Friend WithEvents LB_EPD_Type As Label
    Friend WithEvents CB_EPD_Type As ComboBox
    Friend WithEvents LB_EPD_CS As Label
    Friend WithEvents TB_EPD_CS As TextBox
    Friend WithEvents LB_EPD_DC As Label
    Friend WithEvents TB_EPD_DC As TextBox
    Friend WithEvents LB_EPD_RST As Label
    Friend WithEvents TB_EPD_RST As TextBox
    Friend WithEvents LB_EPD_SDA As Label
    Friend WithEvents TB_EPD_SDA As TextBox
    Friend WithEvents LB_EPD_SCL As Label
    Friend WithEvents TB_EPD_SCL As TextBox
    Friend WithEvents LB_EPD_BUSY As Label
    Friend WithEvents TB_EPD_BUSY As TextBox
    Friend WithEvents LB_MCU As Label
    Friend WithEvents CB_MCU As ComboBox
    Friend WithEvents CB_SRAM_IC As ComboBox
    Friend WithEvents LB_SRAM As Label
    Friend WithEvents CB_SRAM_COM As ComboBox
    Friend WithEvents LB_SRAM_COM As Label
    Friend WithEvents LB_SRAM_MOSI As Label
    Friend WithEvents TB_SRAM_MOSI As TextBox
    Friend WithEvents LB_SRAM_CS As Label
    Friend WithEvents TB_SRAM_CS As TextBox
    Friend WithEvents LB_SRAM_MISO As Label
    Friend WithEvents TB_SRAM_MISO As TextBox
    Friend WithEvents LB_SRAM_SCLK As Label
    Friend WithEvents TB_SRAM_SCLK As TextBox
    Friend WithEvents LB_SRAM_AddressSize As Label
    Friend WithEvents TB_SRAM_AddressSize As TextBox
    Friend WithEvents CB_SD_Card As ComboBox
    Friend WithEvents LB_SD_Card As Label
    Friend WithEvents CB_SD_FAT As ComboBox
    Friend WithEvents LB_SD_FAT As Label
    Friend WithEvents CB_SD_COM As ComboBox
    Friend WithEvents LB_SD_COM As Label
    Friend WithEvents LB_SD_CS As Label
    Friend WithEvents TB_SD_CS As TextBox
    Friend WithEvents LB_SD_MOSI As Label
    Friend WithEvents TB_SD_MOSI As TextBox
    Friend WithEvents LB_SD_MISO As Label
    Friend WithEvents TB_SD_MISO As TextBox
    Friend WithEvents LB_SD_SCLK As Label
    Friend WithEvents TB_SD_SCLK As TextBox
    Friend WithEvents Button_Open As Button
    Friend WithEvents Button_Save As Button
    Friend WithEvents CB_MEM_MAIN As ComboBox
    Friend WithEvents LB_Mem As Label
    Friend WithEvents CB_MEM_COM As ComboBox
    Friend WithEvents LB_MEM_COM As Label
    Friend WithEvents LB_MEM_CS As Label
    Friend WithEvents TB_MEM_CS As TextBox
    Friend WithEvents LB_MEM_MOSI As Label
    Friend WithEvents TB_MEM_MOSI As TextBox
    Friend WithEvents LB_MEM_MISO As Label
    Friend WithEvents TB_MEM_MISO As TextBox
    Friend WithEvents LB_MEM_SCLK As Label
    Friend WithEvents TB_MEM_SCLK As TextBox
    Friend WithEvents LB_MEM_Page_Size As Label
    Friend WithEvents TB_MEM_Page_Size As TextBox
    Friend WithEvents LB_MEM_Sector_Size As Label
    Friend WithEvents TB_MEM_Sector_Size As TextBox
    Friend WithEvents LB_MEM_Sector_Count As Label
    Friend WithEvents TB_MEM_Sector_Count As TextBox
    Friend WithEvents LB_MEM_File_Count As Label
    Friend WithEvents TB_MEM_File_Count As TextBox
    Friend WithEvents LB_MEM_Write_Delay As Label
    Friend WithEvents TB_MEM_Write_Delay As TextBox
    Friend WithEvents CB_Font_SND As ComboBox
    Friend WithEvents LB_Font_SND As Label
    Friend WithEvents LB_Font_H_Space As Label
    Friend WithEvents TB_Font_H_Space As TextBox
    Friend WithEvents LB_Font_V_Space As Label
    Friend WithEvents TB_Font_V_Space As TextBox
    Friend WithEvents CB_Font_Smooth As ComboBox
    Friend WithEvents LB_Font_Smooth As Label
    Friend WithEvents Button_Font_Add_SND As Button
    Friend WithEvents CB_Font_BDF As ComboBox
    Friend WithEvents LB_Font_BDF As Label
    Friend WithEvents Button_Font_Add_BDF As Button
    Friend WithEvents CB_FrameBuffer As ComboBox
    Friend WithEvents LB_FrameBuffer As Label
    Friend WithEvents Cb_Preview As CheckBox
    Friend WithEvents LB_Preview As Label
    Friend WithEvents Button_Clipboard As Button
    Friend WithEvents LB_Clipboard As Label
    Friend WithEvents CB_Busy_Idle As ComboBox
    Friend WithEvents LB_BusyIdleState As Label
    Friend WithEvents CBox_MCU As CheckBox
    Friend WithEvents CBox_EPD_IC As CheckBox
    Friend WithEvents CBox_EPD_Width As CheckBox
    Friend WithEvents CBox_EPD_Height As CheckBox
    Friend WithEvents CBox_WOffset As CheckBox
    Friend WithEvents CBox_HOffset As CheckBox
    Friend WithEvents CBox_EPD_Type As CheckBox
    Friend WithEvents CBox_FrameBuffer As CheckBox
    Friend WithEvents CBox_EPD_COM As CheckBox
    Friend WithEvents CBox_EPD_RST As CheckBox
    Friend WithEvents CBox_EPD_CS As CheckBox
    Friend WithEvents CBox_EPD_DC As CheckBox
    Friend WithEvents CBox_EPD_SDA As CheckBox
    Friend WithEvents CBox_EPD_SCL As CheckBox
    Friend WithEvents CBox_EPD_BUSY As CheckBox
    Friend WithEvents CBox_BUSYIDLE As CheckBox
    Friend WithEvents CBox_SRAM As CheckBox
    Friend WithEvents CBox_SRAM_COM As CheckBox
    Friend WithEvents CBox_SRAM_CS As CheckBox
    Friend WithEvents CBox_SRAM_MOSI As CheckBox
    Friend WithEvents CBox_SRAM_MISO As CheckBox
    Friend WithEvents CBox_SRAM_SCLK As CheckBox
    Friend WithEvents CBox_AddressSize As CheckBox
    Friend WithEvents CBox_Smooth As CheckBox
    Friend WithEvents CBox_HSpace As CheckBox
    Friend WithEvents CBox_VSpace As CheckBox

    ''' <summary>
    ''' Fills each ComboBox, then assigns the defaults one at a time. Because every one of those
    ''' handlers calls UpdateOutput, the block is rebuilt many times here. It is only complete after
    ''' the last assignment; earlier passes show not-yet-built lines as empty text.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' Set before any selection below, because the first handler to run already calls
        ' UpdateOutput, which writes this line.
        MainIncludeText = "Include                      " & """" & "TftLib\EPD_Main.inc" & """" & vbCrLf
        ' The items are strings, so handlers that read SelectedItem write the chip name itself
        ' into the define.
        CB_MCU.ItemsSource = New String() {"18F26K22", "18F46K22", "18F27K42", "18F47K42"}
        CB_EPD_IC.ItemsSource = New String() {"SSD1680", "SSD1681", "SSD1675", "UC8151", "IL0373"}
        CB_EPD_Type.ItemsSource = New String() {"Black/White", "Black/White/Red"}
        CB_FrameBuffer.ItemsSource = New String() {"None", "MCU RAM", "External SRAM"}
        CB_EPD_COM.ItemsSource = New String() {"Hardware SPI", "Software SPI"}
        CB_Busy_Idle.ItemsSource = New String() {"Low", "High"}
        CB_SRAM_IC.ItemsSource = New String() {"23LC512", "23LC1024"}
        CB_SRAM_COM.ItemsSource = New String() {"Hardware SPI", "Software SPI"}
        CB_SD_Card.ItemsSource = New String() {"None", "SD Card"}
        CB_SD_COM.ItemsSource = New String() {"Hardware SPI", "Software SPI"}
        CB_SD_FAT.ItemsSource = New String() {"FAT", "RAW"}
        CB_MEM_MAIN.ItemsSource = New String() {"None", "W25Q16", "W25Q32", "W25Q64"}
        CB_MEM_COM.ItemsSource = New String() {"Hardware SPI", "Software SPI"}
        CB_Font_Smooth.ItemsSource = New String() {"No", "Yes"}
        ' Directory.GetFiles throws DirectoryNotFoundException when a font folder is absent. The
        ' exception then leaves this method before any default below is set.
        CB_Font_SND.ItemsSource = FontFileNames("SND")
        CB_Font_BDF.ItemsSource = FontFileNames("BDF")
        ' These run before any default is assigned, so the font state they set is in place before
        ' the first UpdateOutput call.
        ResetFontSnd()
        ResetFontBdf()

        ' Each assignment below runs the setting's handler once, which builds its line.
        CB_MCU.SelectedIndex = 0
        CB_EPD_IC.SelectedIndex = 0
        TB_EPD_Width.Text = "122"
        TB_EPD_Height.Text = "250"
        TB_Width_Offset.Text = "0"
        TB_Height_Offset.Text = "0"
        CB_EPD_Type.SelectedIndex = 0
        ' Index 1 (MCU RAM) sets TftUsed to 1, so the TftLib include appears from the start. The
        ' SRAM section stays out of the output, because only index 2 shows it.
        CB_FrameBuffer.SelectedIndex = 1
        CB_EPD_COM.SelectedIndex = 0
        TB_EPD_RST.Text = "PORTA.0"
        TB_EPD_CS.Text = "PORTA.1"
        TB_EPD_DC.Text = "PORTA.2"
        TB_EPD_SDA.Text = "PORTC.5"
        TB_EPD_SCL.Text = "PORTC.3"
        TB_EPD_BUSY.Text = "PORTA.3"
        CB_Busy_Idle.SelectedIndex = 0
        CB_SRAM_IC.SelectedIndex = 0
        CB_SRAM_COM.SelectedIndex = 0
        TB_SRAM_CS.Text = "PORTB.0"
        TB_SRAM_MOSI.Text = "PORTC.5"
        TB_SRAM_MISO.Text = "PORTC.4"
        TB_SRAM_SCLK.Text = "PORTC.3"
        TB_SRAM_AddressSize.Text = "16"
        ' Index 0 is "None" for the SD card and, below, for the memory chip. Their lines are built
        ' but kept out of the output.
        CB_SD_Card.SelectedIndex = 0
        CB_SD_COM.SelectedIndex = 0
        CB_SD_FAT.SelectedIndex = 0
        TB_SD_CS.Text = "PORTB.1"
        TB_SD_MOSI.Text = "PORTC.5"
        TB_SD_MISO.Text = "PORTC.4"
        TB_SD_SCLK.Text = "PORTC.3"
        ' With "None" selected, the handler still builds a MEM_IC None line and a None.inc
        ' include. UpdateOutput skips both while the index is 0.
        CB_MEM_MAIN.SelectedIndex = 0
        CB_MEM_COM.SelectedIndex = 0
        TB_MEM_CS.Text = "PORTB.2"
        TB_MEM_MOSI.Text = "PORTC.5"
        TB_MEM_MISO.Text = "PORTC.4"
        TB_MEM_SCLK.Text = "PORTC.3"
        TB_MEM_Page_Size.Text = "256"
        TB_MEM_Sector_Size.Text = "4096"
        TB_MEM_Sector_Count.Text = "512"
        TB_MEM_File_Count.Text = "16"
        TB_MEM_Write_Delay.Text = "5"
        CB_Font_Smooth.SelectedIndex = 0
        ' DropDownClosed does not follow a selection made in code.
        CB_Font_Smooth_DropDownHandle()
        TB_Font_H_Space.Text = "0"
        TB_Font_V_Space.Text = "0"
        ' Index 0 is the "None" entry that FontFileNames always puts first.
        CB_Font_SND.SelectedIndex = 0
        CB_Font_BDF.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Returns "None" followed by the bare file names, with no folder, of the .inc files in the
    ''' kind's font folder. The names are sorted with the default culture-aware comparison, so the
    ''' list order does not depend on the order GetFiles returns. For example, files B.inc and a.inc
    ''' give None, a.inc, B.inc.
    ''' </summary>
    Private Function FontFileNames(kind As String) As List(Of String)
        Dim names As New List(Of String) From {"None"}
        Dim files As String() = IO.Directory.GetFiles(FontFolder(kind), "*.inc")
        Array.Sort(files)
        For Each file As String In files
            names.Add(IO.Path.GetFileName(file))
        Next
        Return names
    End Function

    ''' <summary>
    ''' Resolves against the application's base directory rather than the current working directory,
    ''' so starting the program from another folder still finds the fonts. Kind "SND" gives
    ''' &lt;base&gt;\TftLib\Fonts\SND.
    ''' </summary>
    Private Function FontFolder(kind As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TftLib", "Fonts", kind)
    End Function

    ''' <summary>
    ''' Builds the whole block from the settings' lines, in the library's order, and shows it.
    ''' </summary>
    Private Sub UpdateOutput()
        ' Every handler calls this after storing its own line, so the block always shows the
        ' latest line of each setting. Hidden sections keep their lines, so reselecting an option
        ' brings them back without retyping.
        TextBoxOutputText = "'=============== MCU ===================" & vbCrLf & CB_MCU_Text
        TextBoxOutputText = TextBoxOutputText & "'=============== EPD ===================" & vbCrLf & CB_EPD_IC_Text & TB_EPD_Width_Text & TB_EPD_Height_Text & TB_Width_Offset_Text & TB_Height_Offset_Text & CB_EPD_Type_Text & CB_FrameBuffer_Text & CB_EPD_COM_Text
        TextBoxOutputText = TextBoxOutputText & TB_EPD_RST_Text & TB_EPD_CS_Text & TB_EPD_DC_Text & TB_EPD_SDA_Text & TB_EPD_SCL_Text & TB_EPD_BUSY_Text & CB_Busy_Idle_Text
        ' Only index 2, External SRAM, adds the SRAM settings. None and MCU RAM leave them out.
        If CB_FrameBuffer.SelectedIndex = 2 Then
            TextBoxOutputText = TextBoxOutputText & "'=============== SRAM ===================" & vbCrLf & CB_SRAM_IC_Text & CB_SRAM_COM_Text & TB_SRAM_CS_Text & TB_SRAM_MOSI_Text & TB_SRAM_MISO_Text & TB_SRAM_SCLK_Text & TB_SRAM_AddressSize_Text
        End If
        ' Index 0 is "None" in both the SD and memory lists, so any other choice adds that
        ' section.
        If CB_SD_Card.SelectedIndex > 0 Then
            TextBoxOutputText = TextBoxOutputText & "'=============== SD ===================" & vbCrLf & CB_SD_Card_Text & CB_SD_COM_Text & CB_SD_FAT_Text & TB_SD_CS_Text & TB_SD_MOSI_Text & TB_SD_MISO_Text & TB_SD_SCLK_Text
        End If
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TextBoxOutputText = TextBoxOutputText & "'=============== MEMORY ===================" & vbCrLf & CB_MEM_Text & CB_MEM_COM_Text & TB_MEM_CS_Text & TB_MEM_MOSI_Text & TB_MEM_MISO_Text & TB_MEM_SCLK_Text
            TextBoxOutputText = TextBoxOutputText & TB_MEM_Page_Size_Text & TB_MEM_Sector_Size_Text & TB_MEM_Sector_Count_Text & TB_MEM_File_Count_Text & TB_MEM_Write_Delay_Text
        End If
        ' The font defines are written only once at least one SND font is counted. The
        ' vertical-space line (FontMaxPixels) is written before the horizontal one (FontMaxSpace).
        If SndFontUsed > 0 Then
            TextBoxOutputText = TextBoxOutputText & CB_Font_SND_Text & CB_Font_Smooth_Text & TB_Font_V_Space_Text & TB_Font_H_Space_Text
        End If
        If BdfFontUsed > 0 Then
            TextBoxOutputText = TextBoxOutputText & CB_Font_BDF_Text
        End If
        ' The main include always comes first, then the driver for the selected IC, ahead of every
        ' optional include.
        TextBoxOutputText = TextBoxOutputText & "'=============== INCLUDE ===================" & vbCrLf & MainIncludeText & CB_EPD_IC_Driver0_Text
        ' TftUsed is 1 whenever the frame buffer choice is MCU RAM or External SRAM, and 0 for
        ' None.
        If TftUsed = 1 Then
            TextBoxOutputText = TextBoxOutputText & TftIncludeText
        End If
        ' The device include comes first, then the Fat or Raw include.
        If CB_SD_Card.SelectedIndex > 0 Then
            TextBoxOutputText = TextBoxOutputText & SdCardDeviceIncludeText & SdCardFatRawIncludeText
        End If
        If CB_MEM_MAIN.SelectedIndex > 0 Then
            TextBoxOutputText = TextBoxOutputText & MemoryDeviceIncludeText
        End If
        If SndFontUsed > 0 Then
            ' The font system include goes before the individual font files, so they follow it in
            ' the output.
            TextBoxOutputText = TextBoxOutputText & FontSndSystemIncludeText & String.Concat(SndFontFileNameArray)
        End If
        If BdfFontUsed > 0 Then
            TextBoxOutputText = TextBoxOutputText & FontBdfSystemIncludeText & String.Concat(BdfFontFileNameArray)
        End If
        ' One assignment per update, so the TextBox is refreshed once however many lines changed.
        TB_Output.Text = TextBoxOutputText
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached to the event some other way, such as an
    ''' event attribute in markup. The work sits in CB_MCU_SelectionChangedHandel so that it can
    ''' also be called directly.
    ''' </summary>
    Private Sub CB_MCU_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        CB_MCU_SelectionChangedHandel()
    End Sub

    Public Sub CB_MCU_SelectionChangedHandel()
        ' SelectedItem is an Object, and & turns it into its text. When no item is selected it is
        ' Nothing, which becomes empty and leaves just the padded name.
        CB_MCU_Text = "$define MCU                  " & CB_MCU.SelectedItem & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_EPD_IC_SelectionChangedHandle() Handles CB_EPD_IC.SelectionChanged
        ' Each define pads its name with spaces so the values line up in one column. This one uses
        ' the item's text, for example SSD1680.
        CB_EPD_IC_Text = "$define EPD_IC               " & CB_EPD_IC.SelectedItem & vbCrLf
        ' The file name is built from the IC text, so SSD1680 gives Include
        ' "TftLib\Driver\SSD1680.inc". Each IC listed at load therefore names its driver file
        ' directly.
        CB_EPD_IC_Driver0_Text = "Include                      " & """" & "TftLib\Driver\" & CB_EPD_IC.SelectedItem & ".inc" & """" & vbCrLf
        ' The font system includes are made for one IC, so they follow it.
        If SndFontUsed > 0 Then
            SetSndFontSystemIncludeIcSpecific()
        End If
        If BdfFontUsed > 0 Then
            SetBdfFontSystemIncludeIcSpecific()
        End If
        UpdateOutput()
    End Sub

    Public Sub TB_EPD_Width_TextChangedHandle() Handles TB_EPD_Width.TextChanged
        ' The typed text is written unchanged, with no numeric check, so an empty box leaves the
        ' define without a value. The other text-box handlers behave the same way.
        TB_EPD_Width_Text = "$define EPD_Width            " & TB_EPD_Width.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_EPD_Height_TextChangedHandle() Handles TB_EPD_Height.TextChanged
        TB_EPD_Height_Text = "$define EPD_Height           " & TB_EPD_Height.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_Width_Offset_TextChangedHandle() Handles TB_Width_Offset.TextChanged
        TB_Width_Offset_Text = "$define EPD_WidthOffset      " & TB_Width_Offset.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_Height_Offset_TextChangedHandle() Handles TB_Height_Offset.TextChanged
        TB_Height_Offset_Text = "$define EPD_HeightOffset     " & TB_Height_Offset.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_EPD_Type_SelectionChangedHandle() Handles CB_EPD_Type.SelectionChanged
        ' Writes the index, not the text: 0 for Black/White, 1 for Black/White/Red. The COM,
        ' busy-idle, SD and smoothing defines follow the same rule, with Hardware SPI, Low, FAT
        ' and No written as 0.
        CB_EPD_Type_Text = "$define EPD_Type             " & CB_EPD_Type.SelectedIndex & vbCrLf
        UpdateOutput()
    End Sub

    ''' <summary>
    ''' Without a frame buffer the graphics part of the library (shapes and fonts) is not used, so
    ''' the fonts are cleared. Only an external SRAM frame buffer needs the SRAM settings.
    ''' </summary>
    Public Sub CB_FrameBuffer_SelectionChangedHandle() Handles CB_FrameBuffer.SelectionChanged
        ' Written as the number: 0 for None, 1 for MCU RAM, 2 for External SRAM.
        CB_FrameBuffer_Text = "$define FrameBuffer          " & CB_FrameBuffer.SelectedIndex & vbCrLf
        If CB_FrameBuffer.SelectedIndex = 0 Then
            ' TftUsed is a Byte, and this handler assigns only 0 and 1, matching the TftUsed = 1
            ' test in UpdateOutput.
            TftUsed = 0
            ResetFontSnd()
            ResetFontBdf()
        Else
            TftUsed = 1
            TftIncludeText = "Include                      " & """" & "TftLib\TftLib.inc" & """" & vbCrLf
        End If
        ' The flag passed is True exactly when the SRAM settings are not used, that is, for None
        ' and MCU RAM.
        StrikeSram(CB_FrameBuffer.SelectedIndex <> 2)
        ' Likewise True only when no frame buffer is chosen, the case in which the fonts were just
        ' reset.
        StrikeFonts(TftUsed = 0)
        ' Runs after the resets and flag updates, so the rebuilt block reflects them in the same
        ' change.
        UpdateOutput()
    End Sub

    Public Sub CB_EPD_COM_SelectionChangedHandle() Handles CB_EPD_COM.SelectionChanged
        CB_EPD_COM_Text = "$define EPD_COM              " & CB_EPD_COM.SelectedIndex & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_EPD_RST_TextChangedHandle() Handles TB_EPD_RST.TextChanged
        TB_EPD_RST_Text = "$define EPD_RST              " & TB_EPD_RST.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_EPD_CS_TextChangedHandle() Handles TB_EPD_CS.TextChanged
        TB_EPD_CS_Text = "$define EPD_CS               " & TB_EPD_CS.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_EPD_DC_TextChangedHandle() Handles TB_EPD_DC.TextChanged
        TB_EPD_DC_Text = "$define EPD_DC               " & TB_EPD_DC.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_EPD_SDA_TextChangedHandle() Handles TB_EPD_SDA.TextChanged
        TB_EPD_SDA_Text = "$define EPD_SDA              " & TB_EPD_SDA.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_EPD_SCL_TextChangedHandle() Handles TB_EPD_SCL.TextChanged
        TB_EPD_SCL_Text = "$define EPD_SCL              " & TB_EPD_SCL.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_EPD_BUSY_TextChangedHandle() Handles TB_EPD_BUSY.TextChanged
        TB_EPD_BUSY_Text = "$define EPD_BUSY             " & TB_EPD_BUSY.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_Busy_Idle_SelectionChangedHandle() Handles CB_Busy_Idle.SelectionChanged
        CB_Busy_Idle_Text = "$define EPD_BusyIdle         " & CB_Busy_Idle.SelectedIndex & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_SRAM_IC_SelectionChangedHandle() Handles CB_SRAM_IC.SelectionChanged
        CB_SRAM_IC_Text = "$define SRAM_IC              " & CB_SRAM_IC.SelectedItem & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_SRAM_COM_SelectionChangedHandle() Handles CB_SRAM_COM.SelectionChanged
        CB_SRAM_COM_Text = "$define SRAM_COM             " & CB_SRAM_COM.SelectedIndex & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_SRAM_CS_TextChangedHandle() Handles TB_SRAM_CS.TextChanged
        TB_SRAM_CS_Text = "$define SRAM_CS              " & TB_SRAM_CS.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_SRAM_MOSI_TextChangedHandle() Handles TB_SRAM_MOSI.TextChanged
        TB_SRAM_MOSI_Text = "$define SRAM_MOSI            " & TB_SRAM_MOSI.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_SRAM_MISO_TextChangedHandle() Handles TB_SRAM_MISO.TextChanged
        TB_SRAM_MISO_Text = "$define SRAM_MISO            " & TB_SRAM_MISO.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_SRAM_SCLK_TextChangedHandle() Handles TB_SRAM_SCLK.TextChanged
        TB_SRAM_SCLK_Text = "$define SRAM_SCLK            " & TB_SRAM_SCLK.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_SRAM_AddressSize_TextChangedHandle() Handles TB_SRAM_AddressSize.TextChanged
        TB_SRAM_AddressSize_Text = "$define SRAM_AddressSize     " & TB_SRAM_AddressSize.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_SD_Card_SelectionChangedHandle() Handles CB_SD_Card.SelectionChanged
        CB_SD_Card_Text = "$define SD_Card              " & CB_SD_Card.SelectedIndex & vbCrLf
        ' Set on every SD selection, including None. UpdateOutput decides whether it appears.
        SdCardDeviceIncludeText = "Include                      " & """" & "TftLib\SD\SdCard.inc" & """" & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_SD_COM_SelectionChangedHandle() Handles CB_SD_COM.SelectionChanged
        CB_SD_COM_Text = "$define SD_COM               " & CB_SD_COM.SelectedIndex & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_SD_FAT_SelectionChangedHandle() Handles CB_SD_FAT.SelectionChanged
        CB_SD_FAT_Text = "$define SD_FAT               " & CB_SD_FAT.SelectedIndex & vbCrLf
        ' Index 0 (FAT) picks Fat.inc. Any other index, which here can only be RAW, picks Raw.inc.
        If CB_SD_FAT.SelectedIndex = 0 Then
            SdCardFatRawIncludeText = "Include                      " & """" & "TftLib\SD\Fat.inc" & """" & vbCrLf
        Else
            SdCardFatRawIncludeText = "Include                      " & """" & "TftLib\SD\Raw.inc" & """" & vbCrLf
        End If
        UpdateOutput()
    End Sub

    Public Sub TB_SD_CS_TextChangedHandle() Handles TB_SD_CS.TextChanged
        TB_SD_CS_Text = "$define SD_CS                " & TB_SD_CS.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_SD_MOSI_TextChangedHandle() Handles TB_SD_MOSI.TextChanged
        TB_SD_MOSI_Text = "$define SD_MOSI              " & TB_SD_MOSI.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_SD_MISO_TextChangedHandle() Handles TB_SD_MISO.TextChanged
        TB_SD_MISO_Text = "$define SD_MISO              " & TB_SD_MISO.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_SD_SCLK_TextChangedHandle() Handles TB_SD_SCLK.TextChanged
        TB_SD_SCLK_Text = "$define SD_SCLK              " & TB_SD_SCLK.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_MEM_MAIN_SelectionChangedHandle() Handles CB_MEM_MAIN.SelectionChanged
        ' Uses the chip's text, so W25Q32 gives MEM_IC W25Q32 and Include
        ' "TftLib\Memory\W25Q32.inc".
        CB_MEM_Text = "$define MEM_IC               " & CB_MEM_MAIN.SelectedItem & vbCrLf
        MemoryDeviceIncludeText = "Include                      " & """" & "TftLib\Memory\" & CB_MEM_MAIN.SelectedItem & ".inc" & """" & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub CB_MEM_COM_SelectionChangedHandle() Handles CB_MEM_COM.SelectionChanged
        CB_MEM_COM_Text = "$define MEM_COM              " & CB_MEM_COM.SelectedIndex & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_CS_TextChangedHandle() Handles TB_MEM_CS.TextChanged
        TB_MEM_CS_Text = "$define MEM_CS               " & TB_MEM_CS.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_MOSI_TextChangedHandle() Handles TB_MEM_MOSI.TextChanged
        TB_MEM_MOSI_Text = "$define MEM_MOSI             " & TB_MEM_MOSI.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_MISO_TextChangedHandle() Handles TB_MEM_MISO.TextChanged
        TB_MEM_MISO_Text = "$define MEM_MISO             " & TB_MEM_MISO.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_SCLK_TextChangedHandle() Handles TB_MEM_SCLK.TextChanged
        TB_MEM_SCLK_Text = "$define MEM_SCLK             " & TB_MEM_SCLK.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_Page_Size_TextChangedHandle() Handles TB_MEM_Page_Size.TextChanged
        TB_MEM_Page_Size_Text = "$define MEM_PageSize         " & TB_MEM_Page_Size.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_Sector_Size_TextChangedHandle() Handles TB_MEM_Sector_Size.TextChanged
        TB_MEM_Sector_Size_Text = "$define MEM_SectorSize       " & TB_MEM_Sector_Size.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_Sector_Count_TextChangedHandle() Handles TB_MEM_Sector_Count.TextChanged
        TB_MEM_Sector_Count_Text = "$define MEM_SectorCount      " & TB_MEM_Sector_Count.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_File_Count_TextChangedHandle() Handles TB_MEM_File_Count.TextChanged
        TB_MEM_File_Count_Text = "$define MEM_FileCount        " & TB_MEM_File_Count.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_MEM_Write_Delay_TextChangedHandle() Handles TB_MEM_Write_Delay.TextChanged
        TB_MEM_Write_Delay_Text = "$define MEM_WriteDelay       " & TB_MEM_Write_Delay.Text & vbCrLf
        UpdateOutput()
    End Sub

    ''' <summary>
    ''' Tied to DropDownClosed rather than SelectionChanged, so it also runs when the list closes
    ''' without a change. A selection changed on the closed box with the arrow keys is not written
    ''' until the list is next closed, and code that sets the index must call this itself.
    ''' </summary>
    Public Sub CB_Font_Smooth_DropDownHandle() Handles CB_Font_Smooth.DropDownClosed
        CB_Font_Smooth_Text = "$define FontSmooth           " & CB_Font_Smooth.SelectedIndex & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_Font_H_Space_TextChangedHandle() Handles TB_Font_H_Space.TextChanged
        ' The horizontal-space box feeds the FontMaxSpace define.
        TB_Font_H_Space_Text = "$define FontMaxSpace         " & TB_Font_H_Space.Text & vbCrLf
        UpdateOutput()
    End Sub

    Public Sub TB_Font_V_Space_TextChangedHandle() Handles TB_Font_V_Space.TextChanged
        ' The vertical-space box feeds the FontMaxPixels define.
        TB_Font_V_Space_Text = "$define FontMaxPixels        " & TB_Font_V_Space.Text & vbCrLf
        UpdateOutput()
    End Sub

End Class
