' Declares Gdi32 and user32 imports for adding font data from memory and sending window messages,
' with Auto choosing the character set.
Imports System.Runtime

''' <summary>
''' Native methods
''' </summary>
Friend NotInheritable Class NativeMethods

    Private Const SW_NORMAL As Long = 1

    Friend Declare Auto Function AddFontMemResourceEx Lib "Gdi32.dll" (pbFont As IntPtr, cbFont As Integer, pdv As Integer, ByRef pcFonts As Integer) As IntPtr
    Friend Declare Auto Function SendMessage Lib "user32.dll" (hwnd As IntPtr, wMsg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr

End Class
