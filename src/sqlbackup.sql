-- Settings file (sqlbackup.mdb): the tables the program reads and writes.
CREATE TABLE einstellungen (
    ID INTEGER,
    version TEXT,
    Connection_Timeout INTEGER DEFAULT 1200,
    send_mail BOOLEAN DEFAULT 0,
    SMTP_Server TEXT,
    SMTP_Server_Port INTEGER DEFAULT 25,
    SMTP_SSL BOOLEAN DEFAULT 0,
    mail_user TEXT,
    mail_pwd TEXT,
    SMTP_from TEXT,
    SMTP_to TEXT,
    SMTP_cc TEXT
);
INSERT INTO einstellungen (ID, version) VALUES (1, '0.23');

CREATE TABLE backup (
    ID INTEGER,
    active BOOLEAN DEFAULT 0,
    Typ TEXT,
    server TEXT,
    instance TEXT,
    Port INTEGER,
    Database TEXT,
    WindowsAuthentication BOOLEAN DEFAULT 1,
    SQL_User TEXT,
    SQL_pwd TEXT,
    Backup_Folder TEXT,
    Backup_Filename TEXT,
    Backup_Filename_date_time BOOLEAN DEFAULT 0,
    Backup_Filename_delete_after_hours INTEGER,
    Backup_Database BOOLEAN DEFAULT 1,
    Backup_Logfiles BOOLEAN DEFAULT 0
);
