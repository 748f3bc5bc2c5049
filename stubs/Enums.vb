' Stand-in for SQL Server and the SMO client: the enumerations the program reads. See Smo.vb.
Namespace Microsoft.SqlServer.Management.Smo

    ''' <summary>
    ''' SMO's SqlDataType also has members this one lacks, among them Variant, SysName and
    ''' UserDefinedDataType, so a column of such a type cannot be represented in this stub.
    ''' </summary>
    Public Enum SqlDataType
        None
        BigInt
        Binary
        Bit
        [Char]
        DateTime
        [Decimal]
        Float
        Image
        Int
        Money
        NChar
        NText
        Numeric
        NVarChar
        NVarCharMax
        Real
        SmallDateTime
        SmallInt
        SmallMoney
        Text
        Timestamp
        TinyInt
        UniqueIdentifier
        VarBinary
        VarBinaryMax
        VarChar
        VarCharMax
        Xml
    End Enum

    Public Enum IndexKeyType
        None
        DriPrimaryKey
        DriUniqueKey
    End Enum

    <Flags()> _
    Public Enum DatabaseStatus
        Normal = 1
        Restoring = 2
        RecoveryPending = 4
        Recovering = 8
        Suspect = 16
        Offline = 32
        Standby = 64
        Shutdown = 128
        EmergencyMode = 256
        AutoClosed = 512
        Inaccessible = 992
    End Enum

    Public Enum CompatibilityLevel
        Version60 = 60
        Version65 = 65
        Version70 = 70
        Version80 = 80
        Version90 = 90
        Version100 = 100
    End Enum

    Public Enum FileGrowthType
        KB
        Percent
        None = 99
    End Enum

    Public Enum LoginType
        WindowsUser
        WindowsGroup
        SqlLogin
        Certificate
        AsymmetricKey
    End Enum

    Public Enum ExecutionContext
        Caller
        Owner
        ExecuteAsUser
    End Enum

    Public Enum ImplementationType
        TransactSql
        SqlClr
    End Enum

    Public Enum UserDefinedFunctionType
        Unknown
        Scalar
        Table
        Inline
    End Enum

    Public Enum PermissionState
        Deny
        Revoke
        Grant
        GrantWithGrant
    End Enum

End Namespace

Namespace Microsoft.SqlServer.Management.Smo.Agent

    Public Enum ActivationOrder
        None
        First
        Last
    End Enum

End Namespace
