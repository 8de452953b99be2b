-- Database schema for 003: the tables, their seed rows and the six sort views read by clsSorter.
-- Flags are INT 0/1, but tblping.ping is BIT. Dates written from Now or from the pickers are kept as text.
CREATE TABLE tblDefineSite (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    sitename NVARCHAR(255) NOT NULL DEFAULT '',
    rootsite NVARCHAR(MAX) NOT NULL DEFAULT '',
    rootpage NVARCHAR(MAX) NOT NULL DEFAULT '',
    excludedirectories NVARCHAR(MAX) NOT NULL DEFAULT '',
    excludedfiles NVARCHAR(MAX) NOT NULL DEFAULT '',
    excludefileextensions NVARCHAR(MAX) NOT NULL DEFAULT '',
    crawlinterval INT NOT NULL DEFAULT 150,
    active INT NOT NULL DEFAULT 0,
    activehtmlsitemap INT NOT NULL DEFAULT 0,
    userobots INT NOT NULL DEFAULT 0,
    googleanalytics INT NOT NULL DEFAULT 0,
    casesensitive INT NOT NULL DEFAULT 0,
    windows_username NVARCHAR(255) NOT NULL DEFAULT '',
    windows_password NVARCHAR(MAX) NOT NULL DEFAULT '',
    windows_domain NVARCHAR(255) NOT NULL DEFAULT '',
    windowsauth INT NOT NULL DEFAULT 0,
    outputfolder NVARCHAR(MAX) NOT NULL DEFAULT '',
    sitemapfilename NVARCHAR(255) NOT NULL DEFAULT '',
    htmlsitemapfilename NVARCHAR(255) NOT NULL DEFAULT '',
    changefrequency NVARCHAR(50) NOT NULL DEFAULT 'not specified',
    filelastmod NVARCHAR(50) NOT NULL DEFAULT 'None',
    datelastmod NVARCHAR(50) NOT NULL DEFAULT '',
    priority REAL NOT NULL DEFAULT 0.8,
    usegzip INT NOT NULL DEFAULT 0,
    notify INT NOT NULL DEFAULT 0,
    ftpsitemap INT NOT NULL DEFAULT 0,
    host NVARCHAR(255) NOT NULL DEFAULT '',
    port INT NOT NULL DEFAULT 21,
    name NVARCHAR(255) NOT NULL DEFAULT '',
    pw NVARCHAR(MAX) NOT NULL DEFAULT '',
    ftpdomain NVARCHAR(255) NOT NULL DEFAULT '',
    remotepath NVARCHAR(MAX) NOT NULL DEFAULT '',
    htmlremotepath NVARCHAR(MAX) NOT NULL DEFAULT '',
    usepassive INT NOT NULL DEFAULT 0,
    enable_schedule INT NOT NULL DEFAULT 0,
    daily INT NOT NULL DEFAULT 0,
    weekly INT NOT NULL DEFAULT 0,
    monthly INT NOT NULL DEFAULT 0,
    mon INT NOT NULL DEFAULT 0,
    tue INT NOT NULL DEFAULT 0,
    wed INT NOT NULL DEFAULT 0,
    thu INT NOT NULL DEFAULT 0,
    fri INT NOT NULL DEFAULT 0,
    sat INT NOT NULL DEFAULT 0,
    sun INT NOT NULL DEFAULT 0,
    timefrom NVARCHAR(50) NOT NULL DEFAULT '',
    datefrom NVARCHAR(50) NOT NULL DEFAULT '',
    last_crawled NVARCHAR(50),
    last_ftp NVARCHAR(50),
    last_ping NVARCHAR(50),
    title INT NOT NULL DEFAULT 1,
    description INT NOT NULL DEFAULT 0,
    url INT NOT NULL DEFAULT 0,
    extracts INT NOT NULL DEFAULT 0,
    titlehyperlink INT NOT NULL DEFAULT 0,
    descriptionhyperlink INT NOT NULL DEFAULT 0,
    urlhyperlink INT NOT NULL DEFAULT 0,
    extracthyperlink INT NOT NULL DEFAULT 0,
    formattype NVARCHAR(50) NOT NULL DEFAULT 'Default Vertical List',
    sortlinks NVARCHAR(50) NOT NULL DEFAULT 'Alphabetic Sort A-Z',
    categories INT NOT NULL DEFAULT 0,
    sortcategories NVARCHAR(50) NOT NULL DEFAULT 'Alphabetic Sort A-Z',
    template NVARCHAR(MAX) NOT NULL DEFAULT '',
    stylesheet NVARCHAR(MAX) NOT NULL DEFAULT '',
    titlefont NVARCHAR(MAX) NOT NULL DEFAULT '',
    titlesize NVARCHAR(50) NOT NULL DEFAULT '',
    titlecolor NVARCHAR(50) NOT NULL DEFAULT '',
    descriptionfont NVARCHAR(MAX) NOT NULL DEFAULT '',
    descriptionsize NVARCHAR(50) NOT NULL DEFAULT '',
    descriptioncolor NVARCHAR(50) NOT NULL DEFAULT '',
    urlfont NVARCHAR(MAX) NOT NULL DEFAULT '',
    urlsize NVARCHAR(50) NOT NULL DEFAULT '',
    urlcolor NVARCHAR(50) NOT NULL DEFAULT '',
    extractfont NVARCHAR(MAX) NOT NULL DEFAULT '',
    extractsize NVARCHAR(50) NOT NULL DEFAULT '',
    extractcolor NVARCHAR(50) NOT NULL DEFAULT '',
    categoryfont NVARCHAR(MAX) NOT NULL DEFAULT '',
    categorysize NVARCHAR(50) NOT NULL DEFAULT '',
    categorycolor NVARCHAR(50) NOT NULL DEFAULT '',
    atozfont NVARCHAR(MAX) NOT NULL DEFAULT '',
    atozsize NVARCHAR(50) NOT NULL DEFAULT '',
    atozcolor NVARCHAR(50) NOT NULL DEFAULT '',
    usecsstitle INT NOT NULL DEFAULT 0,
    usecssdescription INT NOT NULL DEFAULT 0,
    usecssurl INT NOT NULL DEFAULT 0,
    usecssextract INT NOT NULL DEFAULT 0,
    usecsscategory INT NOT NULL DEFAULT 0,
    usecssatoz INT NOT NULL DEFAULT 0,
    csstitle NVARCHAR(MAX) NOT NULL DEFAULT '',
    cssdescription NVARCHAR(MAX) NOT NULL DEFAULT '',
    cssurl NVARCHAR(MAX) NOT NULL DEFAULT '',
    cssextract NVARCHAR(MAX) NOT NULL DEFAULT '',
    csscategory NVARCHAR(MAX) NOT NULL DEFAULT '',
    cssatoz NVARCHAR(MAX) NOT NULL DEFAULT '',
    metatagmap NVARCHAR(255) NOT NULL DEFAULT '',
    blanklinesbetweenlinks INT NOT NULL DEFAULT 0,
    blanklinesbetweengroups INT NOT NULL DEFAULT 0,
    start_of_extract INT NOT NULL DEFAULT 0,
    length_of_extract INT NOT NULL DEFAULT 0,
    includew3cdeclaration INT NOT NULL DEFAULT 0,
    w3cdoctypedeclaration NVARCHAR(MAX) NOT NULL DEFAULT '',
    groupnameforunnamedgroup NVARCHAR(255) NOT NULL DEFAULT '',
    tableborderwidth INT NOT NULL DEFAULT 0,
    tablecellspacing INT NOT NULL DEFAULT 0,
    tablecellpadding INT NOT NULL DEFAULT 0,
    displayellipsis INT NOT NULL DEFAULT 0
);
CREATE TABLE tblIndex (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    site_id INT NOT NULL,
    url NVARCHAR(MAX) NOT NULL DEFAULT '',
    file_size INT NOT NULL DEFAULT 0,
    pagetitle NVARCHAR(255) NOT NULL DEFAULT '',
    metadescription NVARCHAR(MAX) NOT NULL DEFAULT '',
    pageextract NVARCHAR(MAX) NOT NULL DEFAULT '',
    folder NVARCHAR(MAX) NOT NULL DEFAULT ''
);
CREATE TABLE tblFolderAlias (
    id INT IDENTITY(1,1) PRIMARY KEY,
    site_id INT NOT NULL,
    folder NVARCHAR(MAX) NOT NULL DEFAULT '',
    folderalias NVARCHAR(255) NOT NULL DEFAULT ''
);
CREATE TABLE tblLogText (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    logtype NVARCHAR(150) NOT NULL DEFAULT '',
    logtext NVARCHAR(400) NOT NULL DEFAULT '',
    logwhen NVARCHAR(50) NOT NULL DEFAULT ''
);
CREATE TABLE tblCheck (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    check1 NVARCHAR(50) NOT NULL DEFAULT ''
);
CREATE TABLE tblEmail (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    smtpservername NVARCHAR(50) NOT NULL DEFAULT '',
    smtpusername NVARCHAR(50) NOT NULL DEFAULT '',
    smtppassword NVARCHAR(50) NOT NULL DEFAULT '',
    fromaddress NVARCHAR(100) NOT NULL DEFAULT '',
    toaddress NVARCHAR(100) NOT NULL DEFAULT '',
    emailsubject NVARCHAR(255) NOT NULL DEFAULT '',
    body NVARCHAR(MAX) NOT NULL DEFAULT '',
    sendemail INT NOT NULL DEFAULT 0
);
CREATE TABLE tblping (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    ping BIT NOT NULL DEFAULT 0,
    name NVARCHAR(100) NOT NULL DEFAULT '',
    url NVARCHAR(255) NOT NULL DEFAULT ''
);
CREATE TABLE tblFormatType (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    description NVARCHAR(50) NOT NULL DEFAULT ''
);
CREATE TABLE tblfontlist (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    fontname NVARCHAR(100) NOT NULL DEFAULT ''
);
CREATE TABLE tblfilenamesxml (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    site_id INT NOT NULL,
    filename NVARCHAR(MAX) NOT NULL DEFAULT ''
);
CREATE TABLE tblfilenameshtml (
    recid INT IDENTITY(1,1) PRIMARY KEY,
    site_id INT NOT NULL,
    filename NVARCHAR(MAX) NOT NULL DEFAULT ''
);
-- Seed rows. The mail settings are always row recid 1.
INSERT INTO tblEmail (sendemail) VALUES (0);
INSERT INTO tblFormatType (description) VALUES ('Default Vertical List');
INSERT INTO tblFormatType (description) VALUES ('2-col vertical table');
INSERT INTO tblFormatType (description) VALUES ('Multi-page A-Z, 2-col');
INSERT INTO tblFormatType (description) VALUES ('Multi-page A-Z, vertical list');
INSERT INTO tblping (ping, name, url) VALUES (0, 'Example ping service', 'http://ping.example.com/ping?sitemap=');
INSERT INTO tblping (ping, name, url) VALUES (0, 'Example submit service', 'http://submit.example.org/ping?sitemap=');
INSERT INTO tblfontlist (fontname) VALUES ('Arial');
INSERT INTO tblfontlist (fontname) VALUES ('Courier New');
INSERT INTO tblfontlist (fontname) VALUES ('Georgia');
INSERT INTO tblfontlist (fontname) VALUES ('Helvetica');
INSERT INTO tblfontlist (fontname) VALUES ('Tahoma');
INSERT INTO tblfontlist (fontname) VALUES ('Times New Roman');
INSERT INTO tblfontlist (fontname) VALUES ('Trebuchet MS');
INSERT INTO tblfontlist (fontname) VALUES ('Verdana');
INSERT INTO tblfontlist (fontname) VALUES ('monospace');
INSERT INTO tblfontlist (fontname) VALUES ('sans-serif');
INSERT INTO tblfontlist (fontname) VALUES ('serif');
-- Sort views: links by page title, and in the folder views by folder (its alias where one is set) first.
CREATE VIEW qrySortOrder_strA_Z_no_folder_sort AS
SELECT TOP 100 PERCENT i.site_id AS site_id, COALESCE(i.url, '') AS url, COALESCE(i.pagetitle, '') AS pagetitle,
    COALESCE(i.metadescription, '') AS metadescription, COALESCE(i.pageextract, '') AS pageextract,
    COALESCE(NULLIF(a.folderalias, ''), i.folder, '') AS folder
FROM tblIndex i LEFT JOIN tblFolderAlias a ON a.site_id = i.site_id AND a.folder = i.folder
ORDER BY pagetitle ASC, url ASC;
CREATE VIEW qrySortOrder_strZ_A_no_folder_sort AS
SELECT TOP 100 PERCENT i.site_id AS site_id, COALESCE(i.url, '') AS url, COALESCE(i.pagetitle, '') AS pagetitle,
    COALESCE(i.metadescription, '') AS metadescription, COALESCE(i.pageextract, '') AS pageextract,
    COALESCE(NULLIF(a.folderalias, ''), i.folder, '') AS folder
FROM tblIndex i LEFT JOIN tblFolderAlias a ON a.site_id = i.site_id AND a.folder = i.folder
ORDER BY pagetitle DESC, url DESC;
CREATE VIEW qrySortOrder_strA_Z_with_folder_sort_A_Z AS
SELECT TOP 100 PERCENT i.site_id AS site_id, COALESCE(i.url, '') AS url, COALESCE(i.pagetitle, '') AS pagetitle,
    COALESCE(i.metadescription, '') AS metadescription, COALESCE(i.pageextract, '') AS pageextract,
    COALESCE(NULLIF(a.folderalias, ''), i.folder, '') AS folder
FROM tblIndex i LEFT JOIN tblFolderAlias a ON a.site_id = i.site_id AND a.folder = i.folder
ORDER BY folder ASC, pagetitle ASC, url ASC;
CREATE VIEW qrySortOrder_strA_Z_with_folder_sort_Z_A AS
SELECT TOP 100 PERCENT i.site_id AS site_id, COALESCE(i.url, '') AS url, COALESCE(i.pagetitle, '') AS pagetitle,
    COALESCE(i.metadescription, '') AS metadescription, COALESCE(i.pageextract, '') AS pageextract,
    COALESCE(NULLIF(a.folderalias, ''), i.folder, '') AS folder
FROM tblIndex i LEFT JOIN tblFolderAlias a ON a.site_id = i.site_id AND a.folder = i.folder
ORDER BY folder DESC, pagetitle ASC, url ASC;
CREATE VIEW qrySortOrder_strZ_A_with_folder_sort_A_Z AS
SELECT TOP 100 PERCENT i.site_id AS site_id, COALESCE(i.url, '') AS url, COALESCE(i.pagetitle, '') AS pagetitle,
    COALESCE(i.metadescription, '') AS metadescription, COALESCE(i.pageextract, '') AS pageextract,
    COALESCE(NULLIF(a.folderalias, ''), i.folder, '') AS folder
FROM tblIndex i LEFT JOIN tblFolderAlias a ON a.site_id = i.site_id AND a.folder = i.folder
ORDER BY folder ASC, pagetitle DESC, url DESC;
CREATE VIEW qrySortOrder_strZ_A_with_folder_sort_Z_A AS
SELECT TOP 100 PERCENT i.site_id AS site_id, COALESCE(i.url, '') AS url, COALESCE(i.pagetitle, '') AS pagetitle,
    COALESCE(i.metadescription, '') AS metadescription, COALESCE(i.pageextract, '') AS pageextract,
    COALESCE(NULLIF(a.folderalias, ''), i.folder, '') AS folder
FROM tblIndex i LEFT JOIN tblFolderAlias a ON a.site_id = i.site_id AND a.folder = i.folder
ORDER BY folder DESC, pagetitle DESC, url DESC;
