Imports System.Security.Cryptography
Imports System.Text

Public Class LicFunctions

    ''' <summary>
    ''' This machine's hardware ID, e.g. "1A2B-3C4D-5E6F-7A8B-9C0D": a hash of the machine name,
    ''' processor count and processor identifier, so every call on one machine gives the same ID.
    ''' </summary>
    Public Shared Function MakeKey() As String
        Dim Source As String = Environment.MachineName & "|" & Environment.ProcessorCount & "|" & Environment.GetEnvironmentVariable("PROCESSOR_IDENTIFIER")
        Dim Hash As Byte() = SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(Source.ToUpperInvariant))
        Dim Hex As String = BitConverter.ToString(Hash, 0, 10).Replace("-", "")
        Return String.Join("-", Enumerable.Range(0, 5).Select(Function(i) Hex.Substring(i * 4, 4)))
    End Function

End Class
