-- The tables the request-access page reads and writes (MariaDB).

CREATE TABLE IF NOT EXISTS Passwords (
    PasswordID INT AUTO_INCREMENT PRIMARY KEY,
    PasswordListID INT NOT NULL,
    Title VARCHAR(255) NOT NULL,
    UserName VARCHAR(255) NOT NULL DEFAULT '',
    Description VARCHAR(255) NOT NULL DEFAULT '',
    SiteLocation VARCHAR(255) NOT NULL DEFAULT '',
    Password VARCHAR(255) NOT NULL DEFAULT '',
    Notes TEXT NULL
);

-- Each user's permission on a password: 'V' (view) or 'M' (modify); AccessExpiresAt is NULL when it does not expire.
CREATE TABLE IF NOT EXISTS PasswordPermissions (
    PasswordID INT NOT NULL,
    UserID VARCHAR(100) NOT NULL,
    Permissions CHAR(1) NOT NULL,
    AccessExpiresAt DATETIME NULL,
    PRIMARY KEY (PasswordID, UserID)
);

CREATE TABLE IF NOT EXISTS PasswordStrengthPolicy (
    PasswordStrengthPolicyID INT AUTO_INCREMENT PRIMARY KEY,
    MinimumLowerCaseCharacters INT NOT NULL,
    MinimumUpperCaseCharacters INT NOT NULL,
    MinimumNumericCharacters INT NOT NULL,
    MinimumSymbolCharacters INT NOT NULL,
    PreferredPasswordLength INT NOT NULL,
    RequiresUpperAndLowerCase BOOLEAN NOT NULL,
    CalculationWeightings VARCHAR(100) NOT NULL
);

-- PageSize is "0" for all records; VisibleColumns lists the UniqueNames of the visible columns.
CREATE TABLE IF NOT EXISTS GridSettings (
    UserID VARCHAR(100) NOT NULL,
    GridName VARCHAR(100) NOT NULL,
    ScreenResolution VARCHAR(20) NOT NULL,
    PageSize VARCHAR(10) NOT NULL,
    VisibleColumns TEXT NOT NULL,
    PRIMARY KEY (UserID, GridName, ScreenResolution)
);
