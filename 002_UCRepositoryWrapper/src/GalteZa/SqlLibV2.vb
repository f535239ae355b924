Imports System.Data.Sql
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Imports System.Windows.Forms

Imports System.Drawing

Namespace GalteZa

    ''' <summary>
    ''' The library that contains all the functions interacting with the RDBMS:<br/>
    ''' Microsoft SQL Server, versions 2000, 2005, 2008 or 2008 R2;<br/>
    ''' MySQL 5 and up;<br/>
    ''' Oracle 8, 9 and 10g.<br/>
    ''' ---------------------------------------------------------------------------<br/> 
    ''' SPECIAL NOTES:<br/>
    ''' <u>MS SQL Server</u><br/>
    ''' Most functions works the same for SQL Server 2000, 2005 or 2008 R2.<br/>
    ''' __________________________________________________________________________<br/> 
    ''' <u>MySQL</u><br/>
    ''' Most functions works the same for MySQL 5 and up.<br/>
    ''' __________________________________________________________________________<br/>
    ''' <u>Oracle</u><br/>
    ''' Attention!<br/>
    ''' Oracle 8, Release 8.0.4<br/>
    ''' <ul>
    ''' <li>requires a special <u>oci.dll</u> file version 8.1.7.</li>
    ''' <li>Create User asks for password and authentication settings only</li>
    ''' </ul>
    ''' Oracle 9, Release 9.x<br/>
    ''' <ul>
    ''' <li>All Create User settings available.</li>
    ''' <li>Supports <b>Creation of views</b>.</li>
    ''' </ul>
    ''' Oracle 10g<br/>
    ''' <ul>
    ''' <li>All Create User settings available.</li>
    ''' <li>Supports Rename on some objects.</li>
    ''' </ul>
    ''' __________________________________________________________________________<br/>
    ''' </summary>
    Partial Public Class SqlLib
        Inherits Exception
        Implements IDisposable, ICloneable

#Region "/////////////////////    ENUMS ///////////////////////////"
        Public Enum SQLServerVersion_Enum As Integer
            ''' <summary>
            ''' Kept apart from Unknown (0): -1 means no check was made yet, 0 means a check found
            ''' no known version.
            ''' </summary>
            Version_SQL_Server_NotChecked = (-1)

            Version_SQL_Server_Unknown = 0

            ''' <summary>
            ''' SQL Server codes are the product's major version number, e.g. 2000 is 8 and 2012 is
            ''' 11.
            ''' </summary>
            Version_SQL_Server_6_5 = 6
            Version_SQL_Server_7 = 7
            Version_SQL_Server_2000 = 8
            Version_SQL_Server_2005 = 9
            Version_SQL_Server_2008 = 10
            ''' <summary>
            ''' Shares the value 10 with 2008, so the two cannot be told apart as enum values, and
            ''' ToString on 10 may return either name.
            ''' </summary>
            Version_SQL_Server_2008_R2 = 10
            Version_SQL_Server_2012 = 11

            ''' <summary>
            ''' MySQL codes are major * 10 + minor, e.g. 5.1 gives 51.
            ''' </summary>
            Version_MYSQL_3 = 30
            Version_MYSQL_4 = 40
            Version_MYSQL_5 = 50
            Version_MYSQL_5_1 = 51
            Version_MYSQL_6 = 60
            Version_MYSQL_7 = 70
            Version_MYSQL_Unknown = 99

            ''' <summary>
            ''' PostgreSQL codes are 200 + major, e.g. 9 gives 209; 200 itself means unknown.
            ''' </summary>
            Version_PostgreSQL_7 = 207
            Version_PostgreSQL_8 = 208
            Version_PostgreSQL_9 = 209
            Version_PostgreSQL_10 = 210

            Version_PostgreSQL_Unknown = 200

            ''' <summary>
            ''' Oracle codes are 300 + major, e.g. 10g gives 310.
            ''' </summary>
            Version_Oracle_Unknown = 300
            Version_Oracle_8g = 308
            Version_Oracle_9g = 309
            Version_Oracle_10g = 310
            Version_Oracle_11g = 311
            Version_Oracle_12g = 312


        End Enum


#End Region


#Region "********************** HELPER STRUCTURES *************************"

        ''' <summary>
        ''' Helper structure for passing SQL Search parameters to search functions.
        ''' For SQL, uses Wildcard characters.
        ''' For RegEx uses RegEx expression
        ''' </summary>
        Public Structure StructObjectSearchParameters
            Public SearchString As String
            Public ObjectType As Long
            Public SearchWildCardSwitch As SqlLib.EnumSearchWildCardSwitch
            ''' <summary>
            ''' A reference type: copies of the structure share one list, and it is Nothing until
            ''' assigned.
            ''' </summary>
            Public ListOfDatabases As List(Of String)

        End Structure


        ''' <summary>
        ''' Specially targeted to UC Query and permits knowing datatype and datalength 
        ''' fora given parameter that has to be passed to sp procedures
        ''' </summary>
        Partial Public Structure StructSQLDataType
            Public DataType As String
            Public DataLength As Integer
        End Structure

#End Region


        '   ****************************** INNER STRUCTURES *************************************************''

        Private Structure _StructBulkCopyInfo
            ''' <summary>
            ''' Long allows row counts past Integer.MaxValue.
            ''' </summary>
            Public RowsCopied As Long
            Public TotalRows As Long
        End Structure

    End Class

End Namespace
