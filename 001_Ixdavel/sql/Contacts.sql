-- The table that TempRecord.Write inserts into: the 18 columns of its INSERT.
CREATE TABLE Contacts (
    ContactId nvarchar(36),
    UserId nvarchar(256),
    NameFirst nvarchar(255),
    NameLast nvarchar(255),
    JobTitle nvarchar(255),
    CompanyName nvarchar(255),
    AddressCity nvarchar(255),
    AddressState nvarchar(255),
    AddressStreetAndNumber nvarchar(255),
    AddressZipCode nvarchar(255),
    AddressCountry nvarchar(255),
    [E-mail] nvarchar(255),
    WebPage nvarchar(255),
    PhoneWork nvarchar(255),
    PhoneMObile nvarchar(255),
    PhoneHome nvarchar(255),
    Fax nvarchar(255),
    Skype nvarchar(255)
);
