' Wires the window's markup elements to the fields and event handlers of MainWindow by
' implementing IComponentConnector.Connect. The WPF markup loader calls Connect once for each
' connection id while it builds the window. Id 1 hooks the window's own Loaded and Closing events.
' Ids 2 to 128 each store one Label, TextBox, ComboBox, CheckBox or Button in a field, and id 30
' also subscribes a SelectionChanged handler. Each branch casts target with CType, so every id
' must match the element type the markup gives it; a mismatch throws InvalidCastException while
' the window loads.
Partial Public Class MainWindow
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector

    ''' <summary>
    ''' Boolean field that starts False; within this file it changes only at the final line of
    ''' Connect.
    ''' </summary>
    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Dispatches on connectionId through a chain of separate If blocks, each ending in Return, so
    ''' at most one branch runs per call and the order of the blocks does not change the result.
    ''' target is the object the loader built for that id, and CType converts it with no check
    ''' beyond the cast. A target of another type throws before the field is assigned. The
    ''' id-to-field mapping is fixed only here, so renumbering or reordering elements in the markup
    ''' changes which field each id fills, and the two must change together. The attributes keep the
    ''' debugger from stepping into the method and hide it from editor member lists.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        ' Id 1 is the window itself: target is cast to MainWindow, but the delegates point at
        ' methods on Me. The handlers therefore receive the window's own Loaded and Closing
        ' notifications.
        If (connectionId = 1) Then
            ' Loaded takes a RoutedEventHandler and is raised after the loader has finished
            ' connecting. Window_Loaded can therefore use the fields stored by ids 2 to 128.
            AddHandler CType(target, MainWindow).Loaded, New System.Windows.RoutedEventHandler(AddressOf Me.Window_Loaded)
            ' CancelEventHandler lets Window_Closing set e.Cancel to True to keep the window open.
            ' AddHandler adds a new subscription on every call, so connecting id 1 twice would run
            ' each handler twice per event.
            AddHandler CType(target, MainWindow).Closing, New System.ComponentModel.CancelEventHandler(AddressOf Me.Window_Closing)
            ' Without this Return, the id would fail every later test and reach the _contentLoaded
            ' assignment at the end. The Returns are what keep a matched id from setting that
            ' flag.
            Return
        End If
        ' Ids 2 to 28 fill the EPD_ fields and TB_Output. Fields for one setting share a suffix,
        ' for example CB_EPD_IC at 2 and LB_EPD_IC at 3. LB_ fields receive Labels, TB_ fields
        ' TextBoxes and CB_ fields ComboBoxes.
        If (connectionId = 2) Then
            Me.CB_EPD_IC = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 3) Then
            Me.LB_EPD_IC = CType(target, System.Windows.Controls.Label)
            Return
        End If
        ' Id 4 is the only TextBox in this range without an EPD_ suffix. It is cast exactly like
        ' the TB_EPD_ inputs around it.
        If (connectionId = 4) Then
            Me.TB_Output = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 5) Then
            Me.CB_EPD_COM = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 6) Then
            Me.LB_EPD_COM = CType(target, System.Windows.Controls.Label)
            Return
        End If
        ' From id 7 on, the EPD_ settings come as Label-then-TextBox pairs, such as LB_EPD_Width
        ' at 7 and TB_EPD_Width at 8. The exception is the EPD_Type pair, where the Label at 15
        ' comes before its ComboBox at 16.
        If (connectionId = 7) Then
            Me.LB_EPD_Width = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 8) Then
            Me.TB_EPD_Width = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 9) Then
            Me.LB_EPD_Height = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 10) Then
            Me.TB_EPD_Height = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 11) Then
            Me.LB_Width_Offset = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 12) Then
            Me.TB_Width_Offset = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 13) Then
            Me.LB_Height_Offset = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 14) Then
            Me.TB_Height_Offset = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 15) Then
            Me.LB_EPD_Type = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 16) Then
            Me.CB_EPD_Type = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 17) Then
            Me.LB_EPD_CS = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 18) Then
            Me.TB_EPD_CS = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 19) Then
            Me.LB_EPD_DC = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 20) Then
            Me.TB_EPD_DC = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 21) Then
            Me.LB_EPD_RST = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 22) Then
            Me.TB_EPD_RST = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 23) Then
            Me.LB_EPD_SDA = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 24) Then
            Me.TB_EPD_SDA = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 25) Then
            Me.LB_EPD_SCL = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 26) Then
            Me.TB_EPD_SCL = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 27) Then
            Me.LB_EPD_BUSY = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 28) Then
            Me.TB_EPD_BUSY = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 29) Then
            Me.LB_MCU = CType(target, System.Windows.Controls.Label)
            Return
        End If
        ' CB_MCU is assigned before the handler is attached to that field. The handler therefore
        ' subscribes to the newly connected control, not to whatever the field held before.
        If (connectionId = 30) Then
            Me.CB_MCU = CType(target, System.Windows.Controls.ComboBox)
            ' SelectionChanged calls CB_MCU_SelectionChanged on every change of selection,
            ' including changes made from code such as setting SelectedIndex. A second call with
            ' id 30 would add a second subscription and double each invocation.
            AddHandler Me.CB_MCU.SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.CB_MCU_SelectionChanged)
            Return
        End If
        ' Ids 31 to 44 fill the SRAM_ fields: ComboBoxes for IC (31) and COM (33), each followed
        ' by its Label, then Label-then-TextBox pairs for MOSI, CS, MISO, SCLK and AddressSize.
        If (connectionId = 31) Then
            Me.CB_SRAM_IC = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 32) Then
            Me.LB_SRAM = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 33) Then
            Me.CB_SRAM_COM = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 34) Then
            Me.LB_SRAM_COM = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 35) Then
            Me.LB_SRAM_MOSI = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 36) Then
            Me.TB_SRAM_MOSI = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 37) Then
            Me.LB_SRAM_CS = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 38) Then
            Me.TB_SRAM_CS = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 39) Then
            Me.LB_SRAM_MISO = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 40) Then
            Me.TB_SRAM_MISO = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 41) Then
            Me.LB_SRAM_SCLK = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 42) Then
            Me.TB_SRAM_SCLK = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 43) Then
            Me.LB_SRAM_AddressSize = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 44) Then
            Me.TB_SRAM_AddressSize = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        ' Ids 45 to 58 fill the SD_ fields in the same pattern. The Card, FAT and COM ComboBoxes
        ' are each followed by a Label, and then CS, MOSI, MISO and SCLK come as
        ' Label-then-TextBox pairs.
        If (connectionId = 45) Then
            Me.CB_SD_Card = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 46) Then
            Me.LB_SD_Card = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 47) Then
            Me.CB_SD_FAT = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 48) Then
            Me.LB_SD_FAT = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 49) Then
            Me.CB_SD_COM = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 50) Then
            Me.LB_SD_COM = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 51) Then
            Me.LB_SD_CS = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 52) Then
            Me.TB_SD_CS = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 53) Then
            Me.LB_SD_MOSI = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 54) Then
            Me.TB_SD_MOSI = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 55) Then
            Me.LB_SD_MISO = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 56) Then
            Me.TB_SD_MISO = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 57) Then
            Me.LB_SD_SCLK = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 58) Then
            Me.TB_SD_SCLK = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        ' Ids 59 and 60 only store Button_Open and Button_Save. Connect attaches no Click handler
        ' to either button; only ids 1 and 30 subscribe events here.
        If (connectionId = 59) Then
            Me.Button_Open = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 60) Then
            Me.Button_Save = CType(target, System.Windows.Controls.Button)
            Return
        End If
        ' Ids 61 to 82 fill the MEM_ fields. CB_MEM_MAIN pairs with LB_Mem, whose suffix differs
        ' from the ComboBox's, so the two cannot be matched by name alone.
        If (connectionId = 61) Then
            Me.CB_MEM_MAIN = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 62) Then
            Me.LB_Mem = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 63) Then
            Me.CB_MEM_COM = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 64) Then
            Me.LB_MEM_COM = CType(target, System.Windows.Controls.Label)
            Return
        End If
        ' Ids 65 to 82 are Label-then-TextBox pairs, in order: CS, MOSI, MISO, SCLK, Page_Size,
        ' Sector_Size, Sector_Count, File_Count and Write_Delay. Each TextBox id is its Label's id
        ' plus one.
        If (connectionId = 65) Then
            Me.LB_MEM_CS = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 66) Then
            Me.TB_MEM_CS = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 67) Then
            Me.LB_MEM_MOSI = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 68) Then
            Me.TB_MEM_MOSI = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 69) Then
            Me.LB_MEM_MISO = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 70) Then
            Me.TB_MEM_MISO = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 71) Then
            Me.LB_MEM_SCLK = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 72) Then
            Me.TB_MEM_SCLK = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 73) Then
            Me.LB_MEM_Page_Size = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 74) Then
            Me.TB_MEM_Page_Size = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 75) Then
            Me.LB_MEM_Sector_Size = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 76) Then
            Me.TB_MEM_Sector_Size = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 77) Then
            Me.LB_MEM_Sector_Count = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 78) Then
            Me.TB_MEM_Sector_Count = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 79) Then
            Me.LB_MEM_File_Count = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 80) Then
            Me.TB_MEM_File_Count = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 81) Then
            Me.LB_MEM_Write_Delay = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 82) Then
            Me.TB_MEM_Write_Delay = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        ' Ids 83 to 94 fill the Font_ fields. Here each ComboBox id comes before its Label (83/84,
        ' 89/90, 92/93), while the H_Space and V_Space TextBoxes follow their Labels.
        If (connectionId = 83) Then
            Me.CB_Font_SND = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 84) Then
            Me.LB_Font_SND = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 85) Then
            Me.LB_Font_H_Space = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 86) Then
            Me.TB_Font_H_Space = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 87) Then
            Me.LB_Font_V_Space = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 88) Then
            Me.TB_Font_V_Space = CType(target, System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 89) Then
            Me.CB_Font_Smooth = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 90) Then
            Me.LB_Font_Smooth = CType(target, System.Windows.Controls.Label)
            Return
        End If
        ' Button_Font_Add_SND at 91 and Button_Font_Add_BDF at 94 are stored without any event
        ' subscription, like the other Button fields.
        If (connectionId = 91) Then
            Me.Button_Font_Add_SND = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 92) Then
            Me.CB_Font_BDF = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 93) Then
            Me.LB_Font_BDF = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 94) Then
            Me.Button_Font_Add_BDF = CType(target, System.Windows.Controls.Button)
            Return
        End If
        ' Ids 95 to 102 store the FrameBuffer, Preview, Clipboard and busy-idle fields, in each
        ' case the control before its Label.
        If (connectionId = 95) Then
            Me.CB_FrameBuffer = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 96) Then
            Me.LB_FrameBuffer = CType(target, System.Windows.Controls.Label)
            Return
        End If
        ' Cb_Preview is cast to CheckBox, not ComboBox, even though it shares the CB letters used
        ' by the ComboBox fields. The cast decides the type, not the prefix.
        If (connectionId = 97) Then
            Me.Cb_Preview = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 98) Then
            Me.LB_Preview = CType(target, System.Windows.Controls.Label)
            Return
        End If
        If (connectionId = 99) Then
            Me.Button_Clipboard = CType(target, System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 100) Then
            Me.LB_Clipboard = CType(target, System.Windows.Controls.Label)
            Return
        End If
        ' CB_Busy_Idle pairs with LB_BusyIdleState; their suffixes are spelled differently.
        If (connectionId = 101) Then
            Me.CB_Busy_Idle = CType(target, System.Windows.Controls.ComboBox)
            Return
        End If
        If (connectionId = 102) Then
            Me.LB_BusyIdleState = CType(target, System.Windows.Controls.Label)
            Return
        End If
        ' Ids 103 to 128 each store a CheckBox in a CBox_ field. That is 26 ids for 26 fields, and
        ' none of them is for the SD_ or MEM_ settings. Their order differs from the fields above:
        ' for example, CBox_FrameBuffer at 110 sits between CBox_EPD_Type and CBox_EPD_COM, and
        ' CBox_EPD_RST comes before CBox_EPD_CS.
        If (connectionId = 103) Then
            Me.CBox_MCU = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 104) Then
            Me.CBox_EPD_IC = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 105) Then
            Me.CBox_EPD_Width = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 106) Then
            Me.CBox_EPD_Height = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        ' CBox_WOffset and CBox_HOffset use short forms of the Width_Offset and Height_Offset
        ' suffixes found on the LB_ and TB_ fields.
        If (connectionId = 107) Then
            Me.CBox_WOffset = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 108) Then
            Me.CBox_HOffset = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 109) Then
            Me.CBox_EPD_Type = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 110) Then
            Me.CBox_FrameBuffer = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 111) Then
            Me.CBox_EPD_COM = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 112) Then
            Me.CBox_EPD_RST = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 113) Then
            Me.CBox_EPD_CS = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 114) Then
            Me.CBox_EPD_DC = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 115) Then
            Me.CBox_EPD_SDA = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 116) Then
            Me.CBox_EPD_SCL = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 117) Then
            Me.CBox_EPD_BUSY = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        ' CBox_BUSYIDLE, spelled differently again from CB_Busy_Idle, is the last of the
        ' checkboxes for the EPD_ and busy-idle settings.
        If (connectionId = 118) Then
            Me.CBox_BUSYIDLE = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        ' Ids 119 to 125 are the SRAM_ checkboxes, ending with CBox_AddressSize, which drops the
        ' SRAM_ part found in TB_SRAM_AddressSize.
        If (connectionId = 119) Then
            Me.CBox_SRAM = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 120) Then
            Me.CBox_SRAM_COM = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 121) Then
            Me.CBox_SRAM_CS = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 122) Then
            Me.CBox_SRAM_MOSI = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 123) Then
            Me.CBox_SRAM_MISO = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 124) Then
            Me.CBox_SRAM_SCLK = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 125) Then
            Me.CBox_AddressSize = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        ' Ids 126 to 128 are the Font_ checkboxes, with short names Smooth, HSpace and VSpace. Id
        ' 128 is the highest id this method handles.
        If (connectionId = 126) Then
            Me.CBox_Smooth = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 127) Then
            Me.CBox_HSpace = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        If (connectionId = 128) Then
            Me.CBox_VSpace = CType(target, System.Windows.Controls.CheckBox)
            Return
        End If
        ' Reached only when connectionId matched none of ids 1 to 128, because every matched
        ' branch returns first. Such a call assigns no field and sets _contentLoaded to True. For
        ' example, Connect(129, x) fails all 128 tests and sets the flag, while Connect(128, x)
        ' stores CBox_VSpace and returns with the flag unchanged.
        Me._contentLoaded = True
    End Sub
End Class
