Public Class SharedFunctions

    ''' <summary>
    ''' Çalışan programın klasörü, sonunda ayraç olmadan. Kütüphane exe içinden yüklendiğinde de geçerlidir.
    ''' </summary>
    Public Shared ReadOnly Property AssemblyDirectory() As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
        End Get
    End Property
End Class
