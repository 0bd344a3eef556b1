' STAND-IN for the maker's update server, which can't be had here: a small HTTP server on the
' loopback address and port given on its command line, beside the release exe it publishes:
'     mono UpdateServer.exe 127.0.0.1 8765 path/to/MyFlashDriveLED.exe [version]
' /version     the latest version: the one given, else the release exe's own
' /md5         the release exe's MD5
' /register    every registration check is answered "not registered"
' /stats       answered "OK"; every request is printed

Module UpdateServer

    Sub Main(ByVal args() As String)
        Dim my_Version As String
        Dim my_MD5 As String

        If args.Length > 3 Then
            my_Version = args(3)
        Else
            my_Version = Reflection.AssemblyName.GetAssemblyName(args(2)).Version.ToString
        End If
        Using my_Hash = Security.Cryptography.MD5.Create(), my_File = IO.File.OpenRead(args(2))
            my_MD5 = BitConverter.ToString(my_Hash.ComputeHash(my_File)).Replace("-", "")
        End Using

        Dim my_Listener As New Net.HttpListener
        my_Listener.Prefixes.Add("http://" & args(0) & ":" & args(1) & "/")
        my_Listener.Start()
        Console.WriteLine("Update server stand-in at http://" & args(0) & ":" & args(1) & "/ publishes version " & my_Version & ", MD5 " & my_MD5)

        Do
            Dim my_Context = my_Listener.GetContext()
            Dim my_Answer As String

            Console.WriteLine(Now.ToString("HH:mm:ss") & " " & my_Context.Request.Url.PathAndQuery)
            Select Case my_Context.Request.Url.AbsolutePath
                Case "/version"
                    my_Answer = my_Version
                Case "/md5"
                    my_Answer = my_MD5
                Case "/register"
                    my_Answer = "not registered"
                Case "/stats"
                    my_Answer = "OK"
                Case Else
                    my_Context.Response.StatusCode = 404
                    my_Answer = "not found"
            End Select

            Dim my_Bytes = Text.Encoding.UTF8.GetBytes(my_Answer)
            my_Context.Response.OutputStream.Write(my_Bytes, 0, my_Bytes.Length)
            my_Context.Response.Close()
        Loop
    End Sub

End Module
