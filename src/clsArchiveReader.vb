Imports System.Xml
Imports System.Data
Imports System.Text
Imports System.Security.Cryptography

''' <summary>
''' Reads an XML archive of audit records stored as z:row elements under rs:data, which follows
''' s:Schema. It either verifies a chain of per-row checksums or loads the rows into a DataTable.
''' The constructor opens one forward-only XmlReader that both public methods consume and close in
''' their Finally block, so a second call on the same instance finds the reader already closed.
''' </summary>
Public Class clsArchiveReader
    Private sMyArchiveNamePath As String
    Private oXmlReader As XmlReader
    ''' <summary>
    ''' Holds 21 attribute names: indices 0 to 19 are data fields and 20 is the per-row checksum.
    ''' This order fixes both the table's column order and the order in which fields are joined for
    ''' hashing.
    ''' </summary>
    Private AttributeNames(20) As String
    ''' <summary>
    ''' Holds the 1-based number of the row being checked, which is reported on a mismatch and
    ''' hashed into the last row.
    ''' </summary>
    Private nCount As Long = 0

    Private oDataTable As DataTable

    Public Sub New(ByVal sArchiveNamePath As String)
        sMyArchiveNamePath = sArchiveNamePath

        ' XmlReader.Create throws to the caller if the path cannot be opened.
        oXmlReader = XmlReader.Create(sArchiveNamePath)
        oDataTable = New DataTable("Results")

        AttributeNames(0) = "Nr"
        AttributeNames(1) = "DateTime"
        AttributeNames(2) = "ProjectGUID"
        AttributeNames(3) = "DatabaseName"
        AttributeNames(4) = "ApplicationName"
        AttributeNames(5) = "TableName"
        AttributeNames(6) = "FieldName"
        AttributeNames(7) = "EventType"
        AttributeNames(8) = "EventItem"
        AttributeNames(9) = "OldValue"
        AttributeNames(10) = "NewValue"
        AttributeNames(11) = "PCName"
        AttributeNames(12) = "OSUser"
        AttributeNames(13) = "AppUser"
        AttributeNames(14) = "UserName"
        AttributeNames(15) = "AuditType"
        AttributeNames(16) = "Comments"
        AttributeNames(17) = "T1"
        AttributeNames(18) = "T2"
        AttributeNames(19) = "T3"
        AttributeNames(20) = "checksum"

    End Sub


    ''' <summary>
    ''' Returns the attribute name at position 0 to 20; any other index throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As String
        Get
            Item = AttributeNames(iIndex)
        End Get
    End Property

    ''' <summary>
    ''' Returns the 1-based number of the first row whose stored checksum does not match, 0 if every
    ''' row matches, or -1 after an exception. Each row's hash covers the previous row's stored
    ''' checksum, so changing, removing or reordering a row breaks the match at that row or the
    ''' next.
    ''' </summary>
    Public Function CheckArchiveIntegrity() As Long
        Dim textBytes As Byte()
        Dim I As Integer
        Dim fByte As Integer
        Dim lByte As Integer
        Dim MD5 As MD5 = MD5.Create()
        Dim hashBytes As Byte()
        Dim sumString As String = ""
        Dim currentRowString As String = ""
        Dim lastCheckSum As String = ""
        Dim currentCheckSum As String = ""
        Dim FirstWrongLineNr As Long = 0

        nCount = 0
        fByte = 0
        lByte = 0

        Try

            'Try not to use in-memory parsing
            oXmlReader.MoveToContent()
            oXmlReader.ReadToDescendant("s:Schema")
            oXmlReader.ReadToFollowing("rs:data")

            If (oXmlReader.ReadToDescendant("z:row") = True) Then
                nCount += 1
            End If
            ' Start going through lines of the file


            Dim currentRowStringBuilder As New StringBuilder()

            ' The loop stops at end of input, at the first mismatch, or after processing the row
            ' found to be last (lByte = 1).
            Do While (Not (oXmlReader.EOF Or (FirstWrongLineNr <> 0 Or lByte = 1)))
                lastCheckSum = currentCheckSum
                currentRowString = ""

                ' Read and calculate checksum from actual row
                currentCheckSum = LTrim(RTrim(oXmlReader.GetAttribute(AttributeNames(20))))
                currentRowStringBuilder.Length = 0
                ' The row text is the 20 trimmed data attributes joined by commas; a missing
                ' attribute contributes an empty field.
                For I = 0 To 18
                    currentRowStringBuilder.Append(LTrim(RTrim(oXmlReader.GetAttribute(AttributeNames(I)))))
                    currentRowStringBuilder.Append(",")
                Next
                currentRowStringBuilder.Append(LTrim(RTrim(oXmlReader.GetAttribute(AttributeNames(19)))))
                currentRowString = currentRowStringBuilder.ToString()

                Dim currentRowNumber As String = nCount
                ' fByte is 1 for every row except the first, which has no previous checksum. lByte
                ' is 1 only for the last row, detected by trying to move to the next sibling, and
                ' that move also advances the reader for the next pass.
                If nCount = 1 Then
                    fByte = 0
                Else
                    fByte = 1
                End If

                If oXmlReader.ReadToNextSibling("z:row") Then
                    lByte = 0
                Else
                    lByte = 1
                End If


                ' Try to avoid memory problems by limiting string occurence. The row is sized in
                ' bytes, since a character can take more than one.
                ReDim textBytes(Encoding.Default.GetByteCount(currentRowString) + _
                                 fByte * (Strings.Len(lastCheckSum) + 1) + _
                                 lByte * (Strings.Len(currentRowNumber) + 1))

                ' Byte layout: the previous checksum and a 0 byte (except on the first row), the
                ' row text, then a 0 byte and the row number (last row only), and a final 0. The
                ' ReDim bound yields one more element than the sum, and unwritten bytes stay 0.
                ' Example: a 24-character previous checksum and 100 bytes of row text give 126
                ' bytes, with zeros at indices 24 and 125.
                If fByte = 1 Then
                    Encoding.Default.GetBytes(lastCheckSum).CopyTo(textBytes, 0)
                End If

                Encoding.Default.GetBytes(currentRowString).CopyTo(textBytes, fByte * (Strings.Len(lastCheckSum) + 1))

                If lByte = 1 Then
                    Encoding.Default.GetBytes(currentRowNumber).CopyTo(textBytes, _
                                                                        fByte * (Strings.Len(lastCheckSum) + 1) + _
                                                                        Encoding.Default.GetByteCount(currentRowString) + 1)
                End If

                textBytes(textBytes.GetLength(0) - 1) = 0
                hashBytes = MD5.ComputeHash(textBytes, 0, textBytes.GetLength(0))

                ' Check if correct or not
                If currentCheckSum <> Convert.ToBase64String(hashBytes) Then
                    FirstWrongLineNr = nCount
                Else
                    FirstWrongLineNr = 0
                End If

                nCount += 1
            Loop
            CheckArchiveIntegrity = FirstWrongLineNr

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in CheckArchiveIntegrity", MessageBoxButtons.OK, MessageBoxIcon.Error)


            Return -1
        Finally
            oXmlReader.Close()
        End Try

    End Function

    ''' <summary>
    ''' Loads up to QueryCount rows into "Results" with the 20 data columns, with Nr typed UInt64.
    ''' With bDateFilter set, only rows whose DateTime lies within the range, bounds included, are
    ''' kept. Returns Nothing if the expected elements are missing or on most errors; the reader is
    ''' closed in every case.
    ''' </summary>
    Public Function ReadData(ByVal bDateFilter As Boolean, Optional ByVal dFromDate As String = "", Optional ByVal dToDate As String = "", Optional ByVal sQuery As String = "") As DataTable

        Dim I As Integer
        Dim bResult As Boolean
        Dim iValue As Long
        Dim oLocalRow As DataRow
        Dim sRowValue As String

        Dim dFrom As DateTime
        Dim dTo As DateTime

        Try
            If oXmlReader Is Nothing Then
            Else

                oXmlReader.MoveToContent()
                bResult = oXmlReader.ReadToDescendant("s:Schema")
                If bResult = False Then Return Nothing

                bResult = oXmlReader.ReadToFollowing("rs:data")
                If bResult = False Then Return Nothing

                bResult = oXmlReader.ReadToDescendant("z:row")
                If bResult = False Then Return Nothing

                ' Start going through lines of the file
                Try
                    ' The table is a field reused by every call, so its old columns and rows are
                    ' cleared before the schema is rebuilt.
                    oDataTable.Columns.Clear()
                    oDataTable.Rows.Clear()

                Catch ex As Exception
                    MsgBox("Error: " & ex.Message)
                    Return Nothing
                End Try

                Dim nRowNr As Long = 0

                Try

                    ' Fill Top row with Attribute Names which will be used in BindingSource
                    For I = 0 To 19
                        oDataTable.Columns.Add(AttributeNames(I))
                    Next
                    oDataTable.Columns("Nr").DataType = Type.GetType("System.UInt64")

                Catch ex As Exception
                    MsgBox("Error: " & ex.Message)
                    Return Nothing
                End Try

                oLocalRow = Nothing
                Try
                    ' Start going through lines of the file
                    Do While Not (oXmlReader.EOF Or nRowNr = QueryCount)
                        For I = 0 To 19
                            sRowValue = RTrim(oXmlReader.GetAttribute(AttributeNames(I)))
                            ' Nr has index 0, so a new DataRow is started before the other
                            ' attributes are stored. An empty Nr leaves through Exitfor and
                            ' returns the table built so far; after the last row, no sibling is
                            ' found and the next pass meets exactly this case.
                            If AttributeNames(I) = "Nr" Then
                                Try
                                    If sRowValue <> "" Then
                                        oLocalRow = oDataTable.Rows.Add()
                                        nRowNr += 1
                                        iValue = CLng(sRowValue)

                                        oLocalRow(AttributeNames(I)) = iValue

                                    Else
                                        GoTo Exitfor
                                    End If
                                Catch ex As Exception
                                    ' The row has already been added and counted, so after a
                                    ' conversion failure it stays in the table without an Nr, and
                                    ' Continue For moves on to the next attribute.
                                    MsgBox("Error: " & ex.Message)
                                    Continue For
                                End Try
                            Else
                                oLocalRow(AttributeNames(I)) = sRowValue
                            End If
                        Next

                        If bDateFilter Then
                            Try
                                ' The bounds and the row's DateTime each pass through CDate and a
                                ' string formatted to milliseconds before being converted back to
                                ' DateTime for comparison.
                                dFrom = Format(CDate(dFromDate), "yyyy-MM-dd HH:mm:ss.fff")
                                dTo = Format(CDate(dToDate), "yyyy-MM-dd HH:mm:ss.fff")
                                Dim rDate As DateTime = Format(CDate(oLocalRow(AttributeNames(1))), "yyyy-MM-dd HH:mm:ss.fff")
                                If (DateTime.Compare(dFrom, rDate) <= 0 And _
                                       DateTime.Compare(rDate, dTo) <= 0) Then
                                Else
                                    ' Delete on a freshly added row removes it from the table
                                    ' outright. nRowNr is decremented so that excluded rows,
                                    ' including those with unparsable dates, do not count toward
                                    ' QueryCount.
                                    oLocalRow.Delete()
                                    nRowNr -= 1
                                End If

                            Catch ex As Exception
                                MsgBox("Error: " & ex.Message)
                                oLocalRow.Delete()
                                nRowNr -= 1
                            End Try
                        End If

                        oXmlReader.ReadToNextSibling("z:row")
                    Loop
                Catch ex As Exception
                    MsgBox("Error: " & ex.Message)
                    Return Nothing
                End Try
Exitfor:
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error in ReadData", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return Nothing
        Finally
            oXmlReader.Close()
        End Try

        Return oDataTable

    End Function
End Class
