''' <summary>
''' The screen settings the forms read: the colour pattern chosen for the user, the colours of that
''' pattern (DisplayColor fills ColorIds from resources\display_color.csv) and the MDI parent size.
''' </summary>
Public Class DisplaySettings

    ''' <summary>カラーパターン（DisplayColor.SetDisplayColor が設定する）</summary>
    Public Shared color_pattern_code As Integer = COLOR.standard

    ''' <summary>カラーパターンコード</summary>
    Public Enum COLOR
        standard = 0
        classic = 1
    End Enum

    ''' <summary>画面サイズ</summary>
    Public Class FormSizes
        ''' <summary>MDI親画面（WXGA）</summary>
        Public Shared ReadOnly MdiParentWXGA As New Size(1280, 800)
    End Class

    ''' <summary>
    ''' 画面色。プロパティ名は display_color.csv の property_name 列と同じ。
    ''' The properties are Shared: DisplayColor sets them through an instance by reflection and
    ''' the forms read them through the type. They start with the standard pattern.
    ''' </summary>
    Public Class ColorIds
        Public Shared Property CLR_Frm1_All_Back As Drawing.Color = Drawing.Color.FromArgb(254, 254, 224)
        Public Shared Property CLR_Frm1_All_Fore As Drawing.Color = Drawing.Color.FromArgb(0, 0, 0)
        Public Shared Property CLR_Tab1_All_Back As Drawing.Color = Drawing.Color.FromArgb(245, 245, 220)
        Public Shared Property CLR_Tab1_All_Fore As Drawing.Color = Drawing.Color.FromArgb(0, 0, 0)
        Public Shared Property CLR_Btn1_All_Back As Drawing.Color = Drawing.Color.FromArgb(255, 255, 255)
        Public Shared Property CLR_Btn1_All_Fore As Drawing.Color = Drawing.Color.FromArgb(0, 0, 0)
        Public Shared Property CLR_List1_All_Back As Drawing.Color = Drawing.Color.FromArgb(255, 255, 255)
        Public Shared Property CLR_List1_All_Fore As Drawing.Color = Drawing.Color.FromArgb(0, 0, 0)
    End Class

End Class
