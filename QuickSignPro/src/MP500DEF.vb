' Collects fixed values for the device: media and file-type enums, browser size, standard mode
' numbers, and a shared table that pairs video mode names with mode numbers. The shared
' constructor fills the table once, before the class is first used, so callers can read VideoModes
' without any setup. Each mode number appears only once in the table, but some names repeat, so a
' search by name returns whichever matching entry it reaches first.
Imports System.Xml.Serialization

Public Class MP500DEF

    ''' <summary>
    ''' The two constructors take the same arguments in opposite order, so an entry can be built
    ''' either way. The table below always passes the name first.
    ''' </summary>
    Public Structure VideoMode
        Public modeNumber As Integer
        Public modeName As String
        Public Sub New(ByVal Num As Integer, ByVal Name As String)
            modeNumber = Num
            modeName = Name
        End Sub

        Public Sub New(ByVal Name As String, ByVal Num As Integer)
            modeNumber = Num
            modeName = Name
        End Sub
    End Structure

    Public Enum ActiveMediaTypes
        FLASH
        USB
        SDCARD
        HDRIVE
    End Enum

    Public Enum FileTypeIndexes
        VIDEO
        AUDIO
        PICTURE
        PLAYLIST
        BROWSER
    End Enum

    Public Const BROWSER_FULL_WIDTH As Integer = 1024
    Public Const BROWSER_FULL_HEIGHT As Integer = 768
    ''' <summary>
    ''' These three numbers match the table entries named HDMI_CAV_1080p60, HDMI_CAV_1080i60 and
    ''' HDMI_CAV_720p60. Changing one without the other would split them.
    ''' </summary>
    Public Const STANDARD_1080p_MODE_NUM As Integer = 8
    Public Const STANDARD_1080i_MODE_NUM As Integer = 9
    Public Const STANDARD_720p_MODE_NUM As Integer = 10
    ''' <summary>
    ''' The list is public, shared and mutable, so any code that adds entries changes them for every
    ''' caller.
    ''' </summary>
    Public Shared VideoModes As New List(Of VideoMode)

    ''' <summary>
    ''' Runs once per application domain before the first access to a shared member, which fills
    ''' VideoModes exactly once.
    ''' </summary>
    Shared Sub New()
        PopulateVideoModes()
    End Sub

    Private Shared Sub PopulateVideoModes()
        VideoModes.Add(New VideoMode("HDMI_720p50", 13))
        ' The leading zero in 06 and 07 does not change the value: these are the decimal numbers 6
        ' and 7.
        VideoModes.Add(New VideoMode("RGB_1080i50", 06))
        VideoModes.Add(New VideoMode("HDMI_1080i50", 07))
        VideoModes.Add(New VideoMode("HDMI_1080p50", 34))
        VideoModes.Add(New VideoMode("HDMI_480p60", 11))
        VideoModes.Add(New VideoMode("HDMI_480i60", 12))
        VideoModes.Add(New VideoMode("HDMI_576p50", 14))
        VideoModes.Add(New VideoMode("640x480p59", 15))
        VideoModes.Add(New VideoMode("640x480p60", 16))
        VideoModes.Add(New VideoMode("HDMI_480p59", 17))
        VideoModes.Add(New VideoMode("HDMI_720p59", 18))
        VideoModes.Add(New VideoMode("HDMI_1080i59", 19))
        VideoModes.Add(New VideoMode("2880x240", 26))
        VideoModes.Add(New VideoMode("1440x480p59", 27))
        VideoModes.Add(New VideoMode("1440x480p60", 28))
        VideoModes.Add(New VideoMode("HDMI_1080p59", 29))
        VideoModes.Add(New VideoMode("720x288p", 30))
        VideoModes.Add(New VideoMode("2880x576i50", 31))
        VideoModes.Add(New VideoMode("HDMI_2880x288p50", 32))
        VideoModes.Add(New VideoMode("1440x576i50", 33))
        VideoModes.Add(New VideoMode("HDMI_1080p23", 35))
        VideoModes.Add(New VideoMode("1080p24", 36))
        VideoModes.Add(New VideoMode("1080p25", 37))
        VideoModes.Add(New VideoMode("1080p29", 38))
        VideoModes.Add(New VideoMode("1080p30", 39))
        VideoModes.Add(New VideoMode("2880x480p59", 40))
        VideoModes.Add(New VideoMode("2880x480p", 41))
        VideoModes.Add(New VideoMode("2880x576p50", 42))
        VideoModes.Add(New VideoMode("1080i50_1250", 43))
        VideoModes.Add(New VideoMode("1080i100", 44))
        VideoModes.Add(New VideoMode("720p100", 45))
        VideoModes.Add(New VideoMode("576p100", 46))
        VideoModes.Add(New VideoMode("576i100", 47))
        VideoModes.Add(New VideoMode("1080i119", 48))
        VideoModes.Add(New VideoMode("1080i120", 49))
        VideoModes.Add(New VideoMode("HDMI_CAV_1080p60", 8))
        VideoModes.Add(New VideoMode("HDMI_CAV_1080i60", 9))
        VideoModes.Add(New VideoMode("HDMI_CAV_720p60", 10))
        VideoModes.Add(New VideoMode("COMPONENT_480p60", 53))
        VideoModes.Add(New VideoMode("COMPONENT_1080p60", 50))
        VideoModes.Add(New VideoMode("COMPONENT_1080i60", 51))
        VideoModes.Add(New VideoMode("COMPONENT_720p60", 52))
        VideoModes.Add(New VideoMode("COMPONENT_1080p50", 60))
        ' &H3D is a hexadecimal literal for 61, which fits in the run 60 to 63 of the neighbouring
        ' component modes.
        VideoModes.Add(New VideoMode("COMPONENT_1080i50", &H3D))
        VideoModes.Add(New VideoMode("COMPONENT_720p50", 62))
        VideoModes.Add(New VideoMode("COMPONENT_576p50", 63))
        VideoModes.Add(New VideoMode("VESA_1280x768x60", 3))
        ' Each VESA name appears twice with different numbers, so a lookup by name can match
        ' either entry.
        VideoModes.Add(New VideoMode("VESA_1280x768x60", 22))
        VideoModes.Add(New VideoMode("VESA_1280x1024x60", 2))
        VideoModes.Add(New VideoMode("VESA_1280x1024x60", 23))
        VideoModes.Add(New VideoMode("VESA_800x600x60", 5))
        VideoModes.Add(New VideoMode("VESA_800x600x60", 20))
        VideoModes.Add(New VideoMode("VESA_1024x768x60", 4))
        VideoModes.Add(New VideoMode("VESA_1024x768x60", 21))
        VideoModes.Add(New VideoMode("VESA_1360x768x60", 1))
        VideoModes.Add(New VideoMode("VESA_1360x768x60", 24))
        VideoModes.Add(New VideoMode("VESA_1366x768x60", 80))
        VideoModes.Add(New VideoMode("VESA_1600x1200x60", 25))
        VideoModes.Add(New VideoMode("CVBS", 68))
        VideoModes.Add(New VideoMode("SPLIT_HdmiVcr_VgaMain", 90))
        VideoModes.Add(New VideoMode("SPLIT_HdmiVcr_1080p60_VgaMain", 91))
    End Sub


End Class
