''' <summary>
''' The number allocation that Inbound users rest on: Users.getFaxNumberFromNumberbank.
''' </summary>
Public Class NumberBankTests

    ''' <summary>
    ''' Adds a free number to the given bank. Random.Next excludes its upper bound, so the fax is a
    ''' nine-digit 300000000–399999998, stored without a leading zero.
    ''' </summary>
    Private Shared Function AddNumber(ByVal bank As Integer) As String
        Dim fax = CStr(New Random().Next(300000000, 399999999))
        Query(CubeCnn, "insert into Numbers (NumberBankID, Fax) values (@p0, @p1)", bank, fax)
        Return fax
    End Function

    <Fact>
    Public Sub GivenFaxIsAllocatedOnlyWhileFreeAndRecordsTheAllocation()
        Dim fax = AddNumber(3)
        Dim user = Guid.NewGuid

        ' Asks for the number with a leading zero. The returned Fax, like the row, has none.
        Dim number = New Users().getFaxNumberFromNumberbank(user, 2, "tester", 3, "0" & fax)
        Assert.Equal(fax, number.Fax)
        Dim row = Query(CubeCnn, "select * from Numbers where Fax = @p0", fax).Rows(0)
        Assert.Equal(user, CType(row("userid"), Guid))
        Assert.Equal(2L, CLng(row("companyid")))
        Assert.Equal("tester", CStr(row("allocatedby")))
        Assert.False(IsDBNull(row("dateallocated")))

        ' The number is now allocated, so a second request for it gives Nothing.
        Assert.Null(New Users().getFaxNumberFromNumberbank(Guid.NewGuid, 2, "tester", 3, fax))
    End Sub

    <Fact>
    Public Sub BankMinusOneTakesAnyBankAndAnEmptyBankGivesNothing()
        Dim db As New DBDataContext(CubeCnn)
        ' A new bank with no numbers in it.
        Dim empty As New NumberBank With {.Name = Unique("empty")}
        db.NumberBanks.InsertOnSubmit(empty)
        db.SubmitChanges()

        Assert.Null(New Users().getFaxNumberFromNumberbank(Guid.NewGuid, 2, "tester", empty.ID, Nothing))
        ' Bank -1 allocates from any bank, so some free number is found.
        Assert.NotNull(New Users().getFaxNumberFromNumberbank(Guid.NewGuid, 2, "tester", -1, Nothing))
    End Sub
End Class
