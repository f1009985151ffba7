Imports System.Collections

''' <summary>
''' Runs each data reader against a fresh TestDatabase and checks the column names and ids its Open
''' variants return; Close comes between two Opens of the same reader object, and the last test
''' shows that Close releases the reader and its connection.
''' </summary>
Public Class ReaderTests

    ''' <summary>The column names of the reader, then column 0 of each row, read to the end.</summary>
    Private Shared Function ReadAll(ByVal r As IDataReader) As String
        ' Names come from the schema before any Read, so they are listed even when no row is left.
        Dim names As New List(Of String)
        For i As Integer = 0 To r.FieldCount - 1
            names.Add(r.GetName(i))
        Next
        Dim ids As New List(Of String)
        ' The reader is read to its end, so after a Read by the caller only the remaining rows are
        ' listed, as the sample view test relies on.
        While r.Read()
            ids.Add(r.GetValue(0).ToString())
        End While
        ' Gives the names joined by commas, then ": ", then the ids, for example
        ' "ProjectID,ProjectName: 4,1"; a reader with no rows gives text ending in ": ".
        Return String.Join(",", names) & ": " & String.Join(",", ids)
    End Function

    ''' <summary>Column 0 of each row, read to the end.</summary>
    Private Shared Function Ids(ByVal r As IDataReader) As String
        Dim s As String = ReadAll(r)
        ' Keeps what follows the first ": ", so a reader with no rows gives "".
        Return s.Substring(s.IndexOf(": ") + 2)
    End Function

    <Fact>
    Public Sub ProjectDataReaderReadsAllInIDOrderAndOneByID()
        Using db As New TestDatabase()
            db.AddProject("P-1", "Beta")
            db.AddProject("P-2", "Alpha")
            Dim r As New ProjectDataReader()
            ' Open with no key returns every column in table order, with the rows ordered by
            ' ProjectID.
            Assert.Equal("ProjectID,ProjectNo,ProjectName,ProjectDate,ProjectIsActive: 1,2", ReadAll(r.Open()))
            r.Close()
            Dim dr As IDataReader = r.OpenByProjectID(2)
            Assert.True(dr.Read())
            ' Columns are read by position: 1 number, 2 name, 3 date, 4 active flag; the date and
            ' flag are what AddProject stores when given none.
            Assert.Equal("P-2|Alpha|" & New DateTime(2024, 3, 1, 10, 30, 0).ToString() & "|True", String.Join("|", dr(1), dr(2), dr.GetDateTime(3), dr.GetBoolean(4)))
            ' The key matches only the one project.
            Assert.False(dr.Read())
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UserDataReaderReadsAllInIDOrderAndOneByID()
        Using db As New TestDatabase()
            db.AddUser("U-1", "Ann")
            db.AddUser("U-2", "Bob", False)
            Dim r As New UserDataReader()
            Assert.Equal("UserID,UserNo,UserName,UserPassword,UserIsActive: 1,2", ReadAll(r.Open()))
            r.Close()
            Dim dr As IDataReader = r.OpenByUserID(2)
            Assert.True(dr.Read())
            ' The inactive flag is the False passed to AddUser; the password is the one AddUser
            ' stored, since none was passed.
            Assert.Equal("U-2|Bob|secret|False", String.Join("|", dr(1), dr(2), dr(3), dr.GetBoolean(4)))
            Assert.False(dr.Read())
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SampleDataReaderOpensByEachKeyAndDeletesByEachKey()
        Using db As New TestDatabase()
            ' Ids 1 to 4 follow the order of adding: P-1 holds S-1 and S-2, P-2 holds S-3 and S-4,
            ' Ann has S-1 and S-3, Bob has S-2 and S-4, and S-2 and S-3 have S-1 as parent.
            Dim p1 = db.AddProject("P-1", "Alpha"), p2 = db.AddProject("P-2", "Beta")
            Dim u1 = db.AddUser("U-1", "Ann"), u2 = db.AddUser("U-2", "Bob")
            Dim s1 = db.AddSample("S-1", p1, u1)
            Dim s2 = db.AddSample("S-2", p1, u2, s1)
            Dim s3 = db.AddSample("S-3", p2, u1, s1)
            db.AddSample("S-4", p2, u2)
            Dim r As New SampleDataReader()
            Assert.Equal("SampleID,SampleNo,SampleName,SampleBarCode,SampleDate,SampleLocation,SampleNotes,SampleCustomField1,SampleCustomField2,SampleCustomField3,SampleCustomField4,SampleCustomField5,IsActive,ProjectID,UserID,SampleParentID: 1,2,3,4", ReadAll(r.Open()))
            r.Close()
            Dim dr As IDataReader = r.OpenBySampleID(s2)
            Assert.True(dr.Read())
            ' Column 5 is the location AddSample stores by default, and columns 13 to 15 give
            ' project 1, user 2 and parent 1.
            Assert.Equal("S-2|Sample S-2|Shelf A|1|2|1", String.Join("|", dr(1), dr(2), dr(5), dr(13), dr(14), dr(15)))
            Assert.False(dr.Read())
            r.Close()
            ' The children of S-1 are 2 and 3; the next two Opens list P-1's samples and Ann's.
            Assert.Equal("2,3", Ids(r.OpenBySampleParentID(s1)))
            r.Close()
            Assert.Equal("1,2", Ids(r.OpenByProjectID(p1)))
            r.Close()
            Assert.Equal("1,3", Ids(r.OpenByUserID(u1)))
            r.Close()
            ' Each delete returns the number of rows removed. Removing S-1's children takes 2 and
            ' 3, leaving 1 and 4.
            Assert.Equal(2, r.DeleteBySampleParentID(s1))
            r.Close()
            ' Of P-1's samples only S-1 is left, so 1 row goes, leaving S-4.
            Assert.Equal(1, r.DeleteByProjectID(p1))
            r.Close()
            ' S-4 is the last of Bob's samples, so after this delete the table is empty.
            Assert.Equal(1, r.DeleteByUserID(u2))
            r.Close()
            Assert.Equal("", Ids(r.Open()))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwProjectByNameDataReaderReadsEqualNamesFilteredAndOrdered()
        Using db As New TestDatabase()
            ' Ids 1 to 4. The name must equal "Alpha" exactly, so 2 (Alphabet) is out.
            db.AddProject("P-1", "Alpha") : db.AddProject("P-2", "Alphabet") : db.AddProject("P-3", "Alpha") : db.AddProject("P-4", "Alpha")
            Dim r As New vwProjectByNameDataReader()
            r.Filter = "TM1.[ProjectID] <> 3"
            r.Order = New ArrayList From {New vwProjectByNameDataReader.OrderAttribute(vwProjectByNameDataReader.Attribute.ProjectID, False)}
            ' The exact name leaves 1, 3 and 4, the Filter removes 3, and the descending ProjectID
            ' order gives 4,1.
            Assert.Equal("ProjectID,ProjectName: 4,1", ReadAll(r.Open("Alpha")))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwProjectCheckDataReaderReadsByNoAndActiveFilteredAndOrdered()
        Using db As New TestDatabase()
            db.AddProject("P-1", "A") : db.AddProject("P-1", "B", False) : db.AddProject("P-1", "C") : db.AddProject("P-2", "D") : db.AddProject("P-1", "E")
            Dim r As New vwProjectCheckDataReader()
            r.Filter = "TM1.[ProjectID] <> 3"
            r.Order = New ArrayList From {New vwProjectCheckDataReader.OrderAttribute(vwProjectCheckDataReader.Attribute.ProjectName, False)}
            ' Number P-1 and active leave 1, 3 and 5 (2 is inactive, 4 is P-2). The Filter removes
            ' 3, and names in descending order put E (5) before A (1).
            Assert.Equal("ProjectID,ProjectNo,ProjectName,ProjectIsActive: 5,1", ReadAll(r.Open("P-1", True)))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwProjectDataReaderReadsContainingTextsFilteredAndOrdered()
        Using db As New TestDatabase()
            db.AddProject("AX-1", "Red Fox") : db.AddProject("AX-2", "Red Owl", False) : db.AddProject("BX-3", "Red Cat")
            db.AddProject("AX-4", "Blue Fox") : db.AddProject("AX-5", "Dark Red") : db.AddProject("AX-6", "Red Bee")
            Dim r As New vwProjectDataReader()
            r.Filter = "TM1.[ProjectID] <> 6"
            r.Order = New ArrayList From {New vwProjectDataReader.OrderAttribute(vwProjectDataReader.Attribute.ProjectName)}
            ' Containing is tested, not prefix. AX in the number, Red in the name and active leave
            ' 1 (Red Fox), 5 (Dark Red) and 6. The Filter removes 6, and ascending names put Dark
            ' Red first.
            Assert.Equal("ProjectID,ProjectNo,ProjectName,ProjectDate,ProjectIsActive: 5,1", ReadAll(r.Open("AX", "Red", True)))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwSampleByProjectIDDataReaderReadsAProjectsSamplesWithItsName()
        Using db As New TestDatabase()
            Dim p1 = db.AddProject("P-1", "Alpha"), p2 = db.AddProject("P-2", "Beta"), u = db.AddUser("U-1", "Ann")
            ' Samples 1, 3 and 4 belong to p1. The Filter removes 3, and SampleNo descending puts
            ' S-4 first.
            db.AddSample("S-1", p1, u) : db.AddSample("S-2", p2, u) : db.AddSample("S-3", p1, u) : db.AddSample("S-4", p1, u)
            Dim r As New vwSampleByProjectIDDataReader()
            r.Filter = "TM1.[SampleID] <> 3"
            r.Order = New ArrayList From {New vwSampleByProjectIDDataReader.OrderAttribute(vwSampleByProjectIDDataReader.Attribute.SampleNo, False)}
            Dim dr As IDataReader = r.Open(p1)
            Assert.True(dr.Read())
            ' Column 5 is the project's name, read from the joined project row.
            Assert.Equal("4|S-4|Alpha", String.Join("|", dr(0), dr(1), dr(5)))
            ' After the one Read above, only sample 1 is left to list.
            Assert.Equal("SampleID,SampleNo,SampleName,SampleLocation,ProjectID,ProjectName: 1", ReadAll(dr))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwSampleCheckDataReaderReadsBySampleNoFilteredAndOrdered()
        Using db As New TestDatabase()
            Dim p1 = db.AddProject("P-1", "Alpha"), p2 = db.AddProject("P-2", "Beta"), u = db.AddUser("U-1", "Ann")
            ' Three samples are numbered S-1: 1 and 4 in Alpha, 3 in Beta.
            db.AddSample("S-1", p1, u) : db.AddSample("S-2", p1, u) : db.AddSample("S-1", p2, u) : db.AddSample("S-1", p1, u)
            Dim r As New vwSampleCheckDataReader()
            ' T2 is the alias under which the joined project's columns are filtered; it removes 3.
            r.Filter = "T2.[ProjectName] = 'Alpha'"
            r.Order = New ArrayList From {New vwSampleCheckDataReader.OrderAttribute(vwSampleCheckDataReader.Attribute.SampleID, False)}
            ' Descending SampleID gives 4,1.
            Assert.Equal("SampleID,SampleNo,SampleName,SampleParentID,SampleBarCode,SampleDate,SampleLocation,SampleNotes,ProjectName,ProjectID: 4,1", ReadAll(r.Open("S-1")))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwSampleDataReaderReadsContainingTextsInDateRangeFilteredAndOrdered()
        Using db As New TestDatabase()
            Dim p1 = db.AddProject("P-1", "Alpha"), p2 = db.AddProject("P-2", "Beta"), u = db.AddUser("U-1", "Ann")
            db.AddSample("S-10", p1, u)
            db.AddSample("S-11", p2, u)
            ' Ids 1 to 8 follow the order of adding; only 3, 6, 7 and 8 get a date of their own.
            db.AddSample("S-12", p1, u, Nothing, New DateTime(2024, 6, 1))
            db.AddSample("X-13", p1, u)
            db.AddSample("S-14", p1, u, Nothing, Nothing, "Fridge")
            db.AddSample("S-15", p1, u, Nothing, New DateTime(2024, 5, 20))
            db.AddSample("S-16", p1, u, Nothing, New DateTime(2024, 5, 1))
            db.AddSample("S-17", p1, u, Nothing, New DateTime(2024, 5, 12))
            Dim r As New vwSampleDataReader()
            r.Filter = "TM1.[SampleID] <> 8"
            r.Order = New ArrayList From {New vwSampleDataReader.OrderAttribute(vwSampleDataReader.Attribute.SampleDate, False)}
            ' The number must contain S-1, so 4 is out. The project name must contain lph, so 2 in
            ' Beta is out. The location must contain Shelf, so 5 in the Fridge is out. The date
            ' must lie within 1 to 20 May, so 3 is out. Both ends count, as 6 and 7 show. The
            ' Filter removes 8. By descending date, 1 sorts between 6 and 7, so the default date
            ' AddSample gives lies in that range.
            Assert.Equal("SampleID,SampleNo,SampleName,SampleParentID,SampleBarCode,SampleDate,SampleLocation,SampleNotes,ProjectName,ProjectID,IsActive: 6,1,7",
                         ReadAll(r.Open("S-1", "Sample", "lph", "Shelf", New DateTime(2024, 5, 1), New DateTime(2024, 5, 20))))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwUserCheckDataReaderReadsByNoAndActiveFilteredAndOrdered()
        Using db As New TestDatabase()
            db.AddUser("U-1", "Ann") : db.AddUser("U-1", "Bob", False) : db.AddUser("U-1", "Cy") : db.AddUser("U-2", "Dan") : db.AddUser("U-1", "Eve")
            Dim r As New vwUserCheckDataReader()
            r.Filter = "TM1.[UserID] <> 3"
            r.Order = New ArrayList From {New vwUserCheckDataReader.OrderAttribute(vwUserCheckDataReader.Attribute.UserName, False)}
            ' Number U-1 and active leave 1, 3 and 5. The Filter removes 3, and descending names
            ' put Eve (5) before Ann (1).
            Assert.Equal("UserID,UserNo,UserName,UserPassword,UserIsActive: 5,1", ReadAll(r.Open("U-1", True)))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwUserDataReaderReadsContainingTextsFilteredAndOrdered()
        Using db As New TestDatabase()
            db.AddUser("AX-1", "Ann Lee") : db.AddUser("AX-2", "Ann Roe", False) : db.AddUser("BX-3", "Ann Kay")
            db.AddUser("AX-4", "Bob Lee") : db.AddUser("AX-5", "JoAnn") : db.AddUser("AX-6", "Ann Fox")
            Dim r As New vwUserDataReader()
            r.Filter = "TM1.[UserID] <> 6"
            r.Order = New ArrayList From {New vwUserDataReader.OrderAttribute(vwUserDataReader.Attribute.UserName, False)}
            ' Here the name comes before the number. Ann in the name, AX in the number and active
            ' leave 1, 5 (JoAnn) and 6. The Filter removes 6, and JoAnn sorts after Ann Lee, so it
            ' comes first when descending.
            Assert.Equal("UserID,UserNo,UserName,UserPassword,UserIsActive: 5,1", ReadAll(r.Open("Ann", "AX", True)))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VwUserGetByNameExactDataReaderReadsEqualNamesFilteredAndOrdered()
        Using db As New TestDatabase()
            db.AddUser("U-1", "Ann") : db.AddUser("U-2", "Anne") : db.AddUser("U-3", "Ann") : db.AddUser("U-4", "Ann")
            Dim r As New vwUserGetByNameExactDataReader()
            r.Filter = "TM1.[UserID] <> 3"
            r.Order = New ArrayList From {New vwUserGetByNameExactDataReader.OrderAttribute(vwUserGetByNameExactDataReader.Attribute.UserID, False)}
            ' Anne is not an exact match, so 1, 3 and 4 qualify. The Filter removes 3, and
            ' descending UserID gives 4,1.
            Assert.Equal("UserID,UserName: 4,1", ReadAll(r.Open("Ann")))
            r.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ReaderInsideTransactionSeesItsRowsAndLeavesItOpen()
        Using db As New TestDatabase()
            db.AddProject("P-1", "Alpha")
            Dim seen As String
            Dim tx = db.Factory.GetDeklaritTransaction()
            Try
                db.AddProject("P-2", "Beta")
                Dim r As New vwProjectByNameDataReader()
                ' The reader opens while the thread holds the transaction and finds Beta's id 2.
                ' Closing it must leave the transaction usable, as the insert of P-3 after it
                ' shows.
                seen = Ids(r.Open("Beta"))
                r.Close()
                db.AddProject("P-3", "Gamma")
            Finally
                ' Commit also frees the thread's slot, so a failure here cannot leak into other tests.
                tx.Commit()
            End Try
            ' The check runs only after the Finally block, so a failing assertion cannot skip the
            ' commit.
            Assert.Equal("2", seen)
            Dim after As New ProjectDataReader()
            ' All three rows are present after Commit, including the two added inside the
            ' transaction.
            Assert.Equal("1,2,3", Ids(after.Open()))
            after.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CloseReleasesReaderAndConnectionAndASecondCloseDoesNothing()
        Using db As New TestDatabase()
            db.AddProject("P-1", "Alpha")
            db.AddProject("P-2", "Alpha")
            Dim r As New ProjectDataReader()
            Dim dr As IDataReader = r.Open()
            Assert.True(dr.Read())
            r.Close()
            ' Close shuts the IDataReader handed out by Open, even before it is read to its end.
            Assert.True(dr.IsClosed)
            ' A second Close, and a Dispose after Close, must not throw.
            r.Close()
            r.Dispose()
            Dim v As New vwProjectByNameDataReader()
            dr = v.Open("Alpha")
            Assert.True(dr.Read())
            ' Dispose on its own closes the open reader as well.
            v.Dispose()
            Assert.True(dr.IsClosed)
            v.Close()
            ' Dispose must not throw on any of the twelve reader classes when Open was never
            ' called.
            For Each unopened As IDisposable In New IDisposable() {New ProjectDataReader(), New UserDataReader(), New SampleDataReader(), New vwProjectByNameDataReader(), New vwProjectCheckDataReader(), New vwProjectDataReader(), New vwSampleByProjectIDDataReader(), New vwSampleCheckDataReader(), New vwSampleDataReader(), New vwUserCheckDataReader(), New vwUserDataReader(), New vwUserGetByNameExactDataReader()}
                unopened.Dispose()
            Next
            ' A reader or connection left open would keep the write below waiting on its lock.
            Assert.Equal(2, db.Execute("UPDATE [Project] SET [ProjectName] = 'Beta'"))
        End Using
    End Sub

End Class
