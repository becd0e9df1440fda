DROP TABLE IF EXISTS staff, productlevel, staffroleinventory, property, permissiongroup, permissionitem, staffrolepermission, documenttype, transfergroup;
CREATE TABLE staff (StaffID INT PRIMARY KEY, StaffName VARCHAR(100) NOT NULL, StaffRoleID INT NOT NULL);
CREATE TABLE productlevel (ProductLevelID INT PRIMARY KEY, ProductLevelName VARCHAR(100) NOT NULL);
CREATE TABLE staffroleinventory (StaffRoleID INT NOT NULL, ProductLevelID INT NOT NULL, PRIMARY KEY (StaffRoleID, ProductLevelID));
CREATE TABLE property (HasTemplateFeature INT NOT NULL, HasPrefinishFeature INT NOT NULL);
CREATE TABLE permissiongroup (PermissionGroupID INT NOT NULL, LangID INT NOT NULL, PermissionGroupName VARCHAR(100) NOT NULL,
    PRIMARY KEY (PermissionGroupID, LangID));
CREATE TABLE permissionitem (PermissionItemID INT NOT NULL, LangID INT NOT NULL, PermissionGroupID INT NOT NULL,
    PermissionItemName VARCHAR(100) NOT NULL, PermissionItemURL VARCHAR(200) NOT NULL, PRIMARY KEY (PermissionItemID, LangID));
CREATE TABLE staffrolepermission (StaffRoleID INT NOT NULL, PermissionItemID INT NOT NULL, PRIMARY KEY (StaffRoleID, PermissionItemID));
CREATE TABLE documenttype (DocumentTypeID INT NOT NULL, LangID INT NOT NULL, DocumentTypeName VARCHAR(100) NOT NULL,
    PRIMARY KEY (DocumentTypeID, LangID));
CREATE TABLE transfergroup (TransferGroupID INT PRIMARY KEY, RequestDocumentTypeID INT NOT NULL, FormDocumentTypeID INT NOT NULL,
    TransferDocumentTypeID INT NOT NULL, BackDocumentTypeID INT NOT NULL);
