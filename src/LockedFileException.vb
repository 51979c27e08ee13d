' Builds an exception that, when constructed, records which processes are holding a file, and
' whose text lists them ahead of the wrapped exception's text.
Imports System.Text

Public Class LockedFileException
    Inherits Exception
    Private _OtherProcesses As List(Of Process)
    Private _InnerException As Exception
    ReadOnly Property LockingProcesses As List(Of Process)
        Get
            Return _OtherProcesses
        End Get
    End Property
    Public Sub New(ByVal pFile As String, ByVal pInnerException As Exception)
        ' If the lookup throws, LockingProcesses is Nothing instead of the constructor failing.
        Try
            _OtherProcesses = FileUtil.WhoIsLocking(pFile)
        Catch ex As Exception
            _OtherProcesses = Nothing
        End Try

        _InnerException = pInnerException
    End Sub
    Public Overrides Function ToString() As String
        Dim tStrBldr As New StringBuilder
        ' A Nothing list is joined as an empty one, so the header line still prints with no names.
        tStrBldr.Append("File has been locked by:" & String.Join(",", If(_OtherProcesses, New List(Of Process))) & vbLf)
        If _InnerException IsNot Nothing Then
            tStrBldr.Append(_InnerException.ToString)
        End If


        Return tStrBldr.ToString
    End Function
End Class
