' CRM8100_DMMAIL配信 stand-in: the separate DM mail program of the full system is not here and is not
' rebuilt. This plain stand-in only records the argument it was started with, as a line appended to
' CRM8100_DMMAIL配信.log in the current folder. It is built beside PELNOTRACRM.exe.
Module DmMail

    Sub Main(ByVal args() As String)
        IO.File.AppendAllText("CRM8100_DMMAIL配信.log", String.Join(" ", args) & Environment.NewLine)
    End Sub

End Module
