CREATE TABLE userinfo (
    id int IDENTITY(1,1) PRIMARY KEY,
    username nvarchar(50) NOT NULL,
    userpass nvarchar(50) NOT NULL,
    money decimal(18,2) NOT NULL DEFAULT 0,
    superior nvarchar(50) NULL
);
CREATE TABLE fav (
    id int IDENTITY(1,1) PRIMARY KEY,
    name nvarchar(100) NULL,
    money decimal(18,2) NULL,
    vipmoney decimal(18,2) NULL,
    idothers int NULL,
    username nvarchar(50) NULL,
    fandian decimal(18,2) NULL,
    dingdan int NOT NULL DEFAULT 0,
    dtt datetime NULL,
    chuli bit NOT NULL DEFAULT 0
);
CREATE TABLE shop_main (
    id int IDENTITY(1,1) PRIMARY KEY,
    name nvarchar(100) NOT NULL,
    big_class nvarchar(50) NULL,
    small_class nvarchar(50) NULL,
    money decimal(18,2) NULL,
    vipmoney decimal(18,2) NULL,
    jifen decimal(18,2) NULL
);
CREATE TABLE class (
    id int IDENTITY(1,1) PRIMARY KEY,
    class nvarchar(50) NOT NULL,
    compositor int NULL,
    appertain nvarchar(50) NULL,
    brs int NULL,
    toptuijian bit NOT NULL DEFAULT 0
);
CREATE TABLE msg (
    id int IDENTITY(1,1) PRIMARY KEY,
    msgtitle nvarchar(100) NULL,
    msgtext nvarchar(1000) NULL,
    msgto nvarchar(50) NULL,
    msgfrom nvarchar(50) NULL
);
CREATE TABLE money (
    id int IDENTITY(1,1) PRIMARY KEY,
    foruser nvarchar(50) NULL,
    money decimal(18,2) NULL,
    jifen decimal(18,2) NULL
);
