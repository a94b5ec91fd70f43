Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Win32

Partial Public Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' This stays Nothing until assigned. Mutex is IDisposable, and only the thread that acquired
    ''' it may call ReleaseMutex.
    ''' </summary>
    Private objMutex As Threading.Mutex
    Private version As Double

    Private TextBoxOutputText As String

    ''' <summary>
    ''' String fields start as Nothing, not "". The &amp; operator treats Nothing as empty text, but
    ''' calling a member such as Length or Trim on it throws NullReferenceException.
    ''' </summary>
    Private CB_EPD_IC_Text As String
    Private CB_EPD_IC_Driver0_Text As String
    Private CB_EPD_IC_Driver01_Text As String
    Private CB_EPD_IC_Driver1_Text As String
    Private CB_EPD_IC_Driver2_Text As String
    Private CB_EPD_IC_Driver3_Text As String
    Private CB_EPD_IC_Driver31_Text As String
    Private CB_EPD_IC_Driver4_Text As String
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


    Private MainIncludeText As String
    Private TftIncludeText As String
    Private TouchIncludeText As String
    Private MemoryIncludeText As String
    Private MemoryDeviceIncludeText As String
    Private SdCardIncludeText As String
    Private SdCardFatRawIncludeText As String
    Private SdCardDeviceIncludeText As String
    Private FontSndSystemIncludeText As String
    Private FontBdfSystemIncludeText As String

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
    Private SndFontFileNameArray As String()
    Private SndFontMaxHeightArray As Byte()
    Private SndFontMaxWidthArray As Byte()

    Private BdfFontUsed As Integer
    Private BdfFontAddedArray As Byte()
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

End Class
