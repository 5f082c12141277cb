''' <summary>
''' The database kinds of the ini's DBType key: 1 = Jet file in DbsFolder, 2 = SQL Server through SQL_Connect.
''' </summary>
Public Enum enumDBType As Short
    Access_MDAC_ADOX = 1
    SQL_Server_SQLDMO = 2
End Enum
