Imports MYCS1._0.MODE
Imports Xunit

Public Class MainTests
    ''' <summary>
    ''' Matches only a fully written row for ann; the literal doubles the quote and the backslash of
    ''' a'b\c.
    ''' </summary>
    Const Stored = "select * from account where name='ann' and password='a''b\\c' and superpass='MCYS' and VIP=0 and netbar_ip='127.0.0.1' and reg_date like '20__-%';"

    Shared Function Sql(cmd As String) As String
        Return mycmd("localhost", "mycs", "mycs", "mycs", cmd)
    End Function

    Shared Sub Register(name As String, password As String, Optional pwd As String = "mycs")
        ' The fourth argument equals the value Sql passes to mycmd unless a test overrides it.
        Main({"localhost", "mycs", "mycs", pwd, name, password})
    End Sub

    <Fact> Sub RegistersANameOnce()
        ' All tests share one account table, so each empties it first.
        Sql("delete from account;")
        Register("ann", "a'b\c")
        Assert.Equal("1", Sql(Stored))
        ' A second registration of ann must neither add a row nor change the stored password.
        Register("ann", "other")
        Assert.Equal("1", Sql(Stored))
        Assert.Equal("1", Sql("select * from account;"))
        Dim proxy = Net.WebRequest.DefaultWebProxy
        ' With no default proxy, the test expects di to be stored with an empty netbar_ip.
        Net.WebRequest.DefaultWebProxy = Nothing
        Register("di", "pw")
        Net.WebRequest.DefaultWebProxy = proxy
        Assert.Equal("1", Sql("select * from account where netbar_ip='';"))
    End Sub

    <Fact> Sub RegistersWithoutRegDate()
        Sql("delete from account;")
        Sql("alter table account drop column reg_date;")
        Try
            Register("bo", "pw")
            Assert.Equal("1", Sql(scan("bo")))
        Finally
            ' Finally restores the dropped column so later tests still find reg_date.
            Sql("alter table account add reg_date text;")
        End Try
    End Sub

    <Fact> Sub WrongPasswordRegistersNothing()
        Sql("delete from account;")
        Register("cy", "pw", "wrong")
        Assert.Equal("0", Sql(scan("cy")))
    End Sub
End Class
