[{"domain":"files-host.example","sqlport":"1433","sqldb":"uposdb","sqlu":"sa","sqlpass":"YOUR_SQL_PASSWORD","ftp":"21","ftpu":"YOUR_FTP_USER","ftpp":"YOUR_FTP_PASSWORD","shoppingport":"8080"}]
