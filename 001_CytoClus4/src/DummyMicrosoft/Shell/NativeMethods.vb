Imports System.Windows
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.ComponentModel
Imports System.Windows.Interop

Namespace DummyMicrosoft.Shell

    ''' <summary>
    ''' Native helper methods.
    ''' </summary>
    ''' <QualityBand>Silver</QualityBand>
    <SuppressUnmanagedCodeSecurity()>
    Friend NotInheritable Class NativeMethods

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Parses a Unicode command line string and returns an array of 
        ''' pointers to the command line arguments, along with a count of
        ''' such arguments, in a way that is similar to the standard 
        ''' C run-time argv and argc values.
        ''' </summary>
        ''' <return>Command line as usual strings.</return>
        Public Shared Function CommandLineToArgvW(ByVal cmdLine As String) As String()
            ' Starts at zero so the Finally block has a defined value if the call throws.
            Dim systemAllocatedString = IntPtr.Zero
            Try
                Dim argCount As Integer = 0
                systemAllocatedString = _CommandLineToArgvW(cmdLine, argCount)
                ' A null pointer means the parse failed.
                If systemAllocatedString = IntPtr.Zero Then Throw New Win32Exception()

                Dim args = New String(argCount - 1) {}
                For i As Integer = 0 To argCount - 1
                    ' Each slot is one native pointer, so the offset scales with the process
                    ' bitness: on 64-bit the third argument is read at 2 * 8 = 16 bytes.
                    Dim arraystr = Marshal.ReadIntPtr(systemAllocatedString, i * Marshal.SizeOf(GetType(IntPtr)))
                    args(i) = Marshal.PtrToStringUni(arraystr)
                Next

                Return args
            Finally
                ' The pointer array and its strings are one block from CommandLineToArgvW, so a
                ' single LocalFree releases them all. The strings are copied into managed memory
                ' before this point.
                _LocalFree(systemAllocatedString)
            End Try
        End Function

        'The "Windows API Code Pack for .NET Framework" implementation is not private so it will conflict
        <DllImport("shell32.dll", EntryPoint:="CommandLineToArgvW", CharSet:=CharSet.Unicode)> Private Shared Function _CommandLineToArgvW(<MarshalAs(UnmanagedType.LPWStr)> ByVal cmdLine As String, ByRef numArgs As Integer) As IntPtr
        End Function
        <DllImport("kernel32.dll", EntryPoint:="LocalFree", SetLastError:=True)> Private Shared Function _LocalFree(ByVal hMem As IntPtr) As IntPtr
        End Function

        Public Delegate Function MessageHandler(ByVal uMsg As WM, ByVal wParam As IntPtr, ByVal lParam As IntPtr, ByRef handled As Boolean) As IntPtr
    End Class  ' NativeMethods
End Namespace
