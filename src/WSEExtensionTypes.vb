Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' Values start at 1, so the default 0 of an unassigned variable is not a member. The numbers are
''' visible to COM clients, which use them as stored, so existing members should keep their values.
''' </summary>
<Guid("36BC8188-25D4-47ae-BD8B-732773B772A8"), _
    ComVisible(True)> _
Public Enum WSEExtensionTypes
    'Represents user interface plug ins shown in a modal window.
    wsx_ModalUI = 1
    'Represents user interface plug ins, or functionality that will require user
    'feedback.  Use cases include most toolbars, custom forms and other specific
    'user interaction points.
    wsx_HostedPage = 2
    'Represents toolbar plug ins that act on the active constituent record.
    wsx_UIConstituentToolBar = 3
    'Represents user interface plug ins, or functionality that will require user
    'feedback.  Use cases include most toolbars, custom forms and other specific
    'user interaction points.  This extension will be active on the Gift Details 
    'screen and the extension can pull information from the IBase based business
    'object.  The main function of the toolbar is to act on the active record.
    wsx_UIGiftToolbar = 4
    'Represents user interface plug ins, or functionality that will require user
    'feedback.  Use cases include most toolbars, custom forms and other specific
    'user interaction points.  This toolbar will be active on the Actions Overview
    'Action Details screen, and the main function is to act on the active record.
    wsx_UIActionToolbar = 5
    'Represents system plug ins, or functionality designed to run and
    'perform a set amount of work without requiring user feedback.  Use cases include
    'business objects that manage the manipulation of APIs, complex data and instantiation.
    wsx_NOUI = 6
End Enum
