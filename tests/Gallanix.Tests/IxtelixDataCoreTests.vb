Imports Ixtelix.Data.Core
Imports Xunit

Public Class IxtelixDataCoreTests

    ''' <summary>
    ''' Asserts that the variable is set, so a missing setting fails with that message instead of
    ''' with a connection error later.
    ''' </summary>
    Private Shared ReadOnly Property ConnStr As String
        Get
            Dim value As String = Environment.GetEnvironmentVariable("GALLANIX_TEST_CONNSTR")
            Assert.False(String.IsNullOrWhiteSpace(value), "GALLANIX_TEST_CONNSTR is not set")
            Return value
        End Get
    End Property

    <Fact>
    Public Sub TestConnection_OpensTheDatabaseWithTheStoredConnectionString()
        ' As stored in the registry: password encrypted, decrypted again before connecting.
        Dim stored As String = WithEncryptedPass(ConnStr, ProviderName.Odbc)
        Dim pass As String = New DbConnectionStringHelper(ProviderName.Odbc, ConnStr).Password
        ' The stored form must carry a different password than the plain one, so the encryption
        ' did change the Pwd part.
        Assert.NotEqual(pass, New DbConnectionStringHelper(ProviderName.Odbc, stored).Password)

        Dim connException As Exception = Nothing
        ' The out exception's message becomes the assertion text, so a refused connection shows
        ' its cause.
        Assert.True(TestConnection(ProviderName.Odbc, WithDecryptedPass(stored, ProviderName.Odbc), connException), If(connException Is Nothing, "", connException.Message))
        Assert.Null(connException)
    End Sub

    <Fact>
    Public Sub TestConnection_RefusesAnEmptyConnectionString()
        Dim connException As Exception = Nothing
        ' An empty string is refused with False, and the out parameter receives an
        ' ArgumentNullException.
        Assert.False(TestConnection(ProviderName.Odbc, "", connException))
        Assert.IsType(Of ArgumentNullException)(connException)
    End Sub

    <Fact>
    Public Sub WithDecryptedPass_GivesEmptyForAPasswordThatWasNotEncrypted()
        ' The whole result is expected to be empty, not the connection string with its plain
        ' password left in place.
        Assert.Equal("", WithDecryptedPass("Driver={MariaDB Unicode};Uid=a;Pwd=geheim;", ProviderName.Odbc))
    End Sub

End Class
