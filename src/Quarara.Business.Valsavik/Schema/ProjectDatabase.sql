-- Project database: an SQLite 3 file (kept under its .mdb name) that the Jet stand-in in stubs/OleDb
-- opens. Columns carry Jet type names; text columns compare without regard to case, as in Jet.
-- SavedQueries holds the Jet SQL of each saved query ("stored procedure"), with its parameters in
-- the order the callers add them.
-- Measurement and calculation tables: the key and audit columns first and last, the data columns
-- between them in the order the saved update queries declare them (ValsavikTableInfo adds one
-- parameter per data column, in table order). A missing value is stored as -1 by the program.

CREATE TABLE Regions (
    RegionID GUID PRIMARY KEY,
    RegionCode TEXT(255) COLLATE NOCASE,
    RegionName TEXT(255) COLLATE NOCASE,
    AreaName TEXT(255) COLLATE NOCASE,
    RegionIndex LONG,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

CREATE TABLE Agencies (
    AgencyID GUID PRIMARY KEY,
    RegionID GUID,
    AgencyCode TEXT(255) COLLATE NOCASE,
    AgencyName TEXT(255) COLLATE NOCASE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

CREATE TABLE Reservations (
    ReservationID GUID PRIMARY KEY,
    AgencyID GUID,
    ReservationCode TEXT(255) COLLATE NOCASE,
    ReservationName TEXT(255) COLLATE NOCASE,
    ForestName TEXT(255) COLLATE NOCASE,
    TrustReservation BIT NOT NULL DEFAULT 0,
    ProgramCategory TEXT(255) COLLATE NOCASE,
    ProgramType TEXT(255) COLLATE NOCASE,
    State1 TEXT(255) COLLATE NOCASE,
    State2 TEXT(255) COLLATE NOCASE,
    State3 TEXT(255) COLLATE NOCASE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID SHORT);

CREATE TABLE Projects (
    ProjectID GUID PRIMARY KEY,
    ReservationID GUID,
    ReservationCode TEXT(255) COLLATE NOCASE,
    TypeID LONG,
    Type TEXT(255) COLLATE NOCASE,
    CycleLength SHORT,
    Description TEXT(255) COLLATE NOCASE,
    InitialDate DATETIME,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE);

CREATE TABLE ProjectMeasurementPeriods (
    ProjectPeriodID GUID PRIMARY KEY,
    ProjectID GUID,
    PeriodNumber SHORT,
    PeriodDescription TEXT(255) COLLATE NOCASE,
    PlannedStartDate DATETIME,
    PlannedEndDate DATETIME,
    ActualStartDate DATETIME,
    ActualEndDate DATETIME);

-- Code tables.
CREATE TABLE PlotTypeCodes (
    PlotTypeID LONG PRIMARY KEY,
    Description TEXT(255) COLLATE NOCASE);

CREATE TABLE Species (
    SpeciesID GUID PRIMARY KEY,
    SpeciesCode SHORT,
    SpeciesName TEXT(255) COLLATE NOCASE,
    CoopSpeciesCode TEXT(255) COLLATE NOCASE,
    NickName TEXT(255) COLLATE NOCASE,
    Family TEXT(255) COLLATE NOCASE,
    Genus TEXT(255) COLLATE NOCASE,
    Species TEXT(255) COLLATE NOCASE);

CREATE TABLE SpeciesMerchantabilityStandards (
    SpeciesCode SHORT,
    BIAProjectID GUID,
    WoodlandKey SHORT,
    CFIIndex SHORT,
    CUFTTopDOB SINGLE,
    BDFTTopDOB SINGLE,
    FrequencyMinDBH SINGLE,
    BasalAreaMinDBH SINGLE,
    CUFTMinDBH SINGLE,
    BDFTMinDBH SINGLE,
    LogLength SHORT,
    VolumeEquation TEXT(255) COLLATE NOCASE,
    ScaleRule SHORT,
    TaperCoop TEXT(255) COLLATE NOCASE,
    TaperCoopSubregion SHORT,
    SiteIndexEquation TEXT(255) COLLATE NOCASE,
    FormClassEquation TEXT(255) COLLATE NOCASE,
    TotalHeightEquation TEXT(255) COLLATE NOCASE,
    CUFTHeightEquation TEXT(255) COLLATE NOCASE,
    BDFTHeightEquation TEXT(255) COLLATE NOCASE);

-- Application tables and columns: the inventory tables (AppTables.ID: 1-3 plot, 5-7 regeneration,
-- 8-11 tree tables, as the CFI module groups them), their columns, code lists and validation rules.
CREATE TABLE AppTables (
    ID LONG PRIMARY KEY,
    TableName TEXT(255) COLLATE NOCASE);

CREATE TABLE AppColumns (
    ID GUID PRIMARY KEY,
    TableID LONG,
    DataTypeID LONG,
    CategoryTypeID LONG,
    ColumnName TEXT(255) COLLATE NOCASE,
    Description TEXT(255) COLLATE NOCASE,
    Active BIT NOT NULL DEFAULT 0);

CREATE TABLE AppColumnCodes (
    ColumnID GUID,
    Code TEXT(255) COLLATE NOCASE,
    CodeLabel TEXT(255) COLLATE NOCASE);

CREATE TABLE VALSAVIK_FieldCodes (
    TableName TEXT(255) COLLATE NOCASE,
    ColumnName TEXT(255) COLLATE NOCASE,
    Code TEXT(255) COLLATE NOCASE,
    CodeLabel TEXT(255) COLLATE NOCASE);

CREATE TABLE ValidationRules (
    ID GUID PRIMARY KEY,
    ProjectID GUID,
    TypeID LONG,
    ParentRuleID GUID,
    ColumnID GUID,
    ApplicablePeriods TEXT(255) COLLATE NOCASE,
    RuleEnabled BIT NOT NULL DEFAULT 0,
    Negate BIT NOT NULL DEFAULT 0,
    CheckValue TEXT(255) COLLATE NOCASE,
    ValidationNumber TEXT(255) COLLATE NOCASE,
    ValidationSequenceNumber SHORT,
    ValidationDescription TEXT(255) COLLATE NOCASE,
    CustomValidationMessage TEXT(255) COLLATE NOCASE);

-- Inventory.
CREATE TABLE Plots (
    PlotID GUID PRIMARY KEY,
    ProjectID GUID,
    PlotNumber LONG,
    PlotTypeID SHORT,
    PlotKey TEXT(255) COLLATE NOCASE,
    StateCode SHORT,
    CountyCode SHORT,
    ManagementUnit SHORT,
    Compartment SHORT,
    QuadSheet SHORT,
    Elevation SHORT,
    Aspect SHORT,
    SlopePercent SHORT,
    SlopePosition SHORT,
    HabitatType TEXT(255) COLLATE NOCASE,
    Landform SHORT,
    SoilCode SHORT,
    UTMNorthingCoordinate LONG,
    UTMEastingCoordinate LONG,
    UTMZone SHORT,
    PerAcreExpansion SHORT,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG,
    IsDeleted BIT NOT NULL DEFAULT 0);

CREATE TABLE PlotMeasurements (
    MeasurementID GUID PRIMARY KEY,
    PlotMeasKey TEXT(255) COLLATE NOCASE,
    PlotID GUID,
    PlotKey TEXT(255) COLLATE NOCASE,
    ProjectPeriodID GUID,
    PeriodNumber SHORT,
    MeasurementDate DATETIME,
    PlotStatus SHORT,
    Crew TEXT(50) COLLATE NOCASE,
    LastGrowingSeason SHORT,
    GMP SHORT,
    ForestClassification SHORT,
    StockabilityFactor SINGLE,
    StandAge SHORT,
    CalcSiteIndex SHORT,
    PlotRemarks TEXT(255) COLLATE NOCASE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

CREATE TABLE PlotCustomMeasurements (
    MeasurementID GUID PRIMARY KEY,
    PlotMeasKey TEXT(255) COLLATE NOCASE,
    CanopyClosure SHORT);

CREATE TABLE Trees (
    TreeID GUID PRIMARY KEY,
    PlotID GUID,
    PlotKey TEXT(255) COLLATE NOCASE,
    PlotNumber LONG,
    TreeKey TEXT(255) COLLATE NOCASE,
    TreeNumber SHORT,
    SpeciesCode SHORT,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG,
    IsDeleted BIT NOT NULL DEFAULT 0);

CREATE TABLE TreeMeasurements (
    MeasurementID GUID PRIMARY KEY,
    TreeMeasKey TEXT(255) COLLATE NOCASE,
    TreeID GUID,
    TreeKey TEXT(255) COLLATE NOCASE,
    ProjectPeriodID GUID,
    PeriodNumber SHORT,
    MinorPlot SHORT,
    TreeHistory SHORT,
    IDBH SHORT,
    TotalHeight SHORT,
    TreeAge SHORT,
    CrownRatio SHORT,
    CUFTDefect SHORT,
    BDFTDefect SHORT,
    CUFTMerchHeight SHORT,
    BDFTMerchHeight SHORT,
    CUFTMerchTopDOB SHORT,
    BDFTMerchTopDOB SHORT,
    SIAge SHORT,
    SISpecies SHORT,
    SITotalHeight SHORT,
    Problem1 SHORT,
    Severity1 SHORT,
    Problem2 SHORT,
    Severity2 SHORT,
    Problem3 SHORT,
    Severity3 SHORT,
    DMUML SHORT,
    DMR SHORT,
    TreeRemarks TEXT(255) COLLATE NOCASE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

CREATE TABLE TreeCustomMeasurements (
    MeasurementID GUID PRIMARY KEY,
    TreeMeasKey TEXT(255) COLLATE NOCASE,
    SnagStructureClass SHORT);

-- One row per tree measurement: CalculationID is the measurement's ID, TreeMeasKey its key.
CREATE TABLE TreeCalculations (
    CalculationID GUID PRIMARY KEY,
    TreeMeasKey TEXT(255) COLLATE NOCASE,
    PerAcreExpansion SINGLE,
    CalcDBH SINGLE,
    CalcBA SINGLE,
    CalcTotalHeight SINGLE,
    CalcCUFTHeight SINGLE,
    CalcCUFTDefect SINGLE,
    CalcCUFTTopDOB SINGLE,
    CalcCUFTTopDIB SINGLE,
    CalcBDFTHeight SINGLE,
    CalcBDFTDefect SINGLE,
    CalcBDFTTopDOB SINGLE,
    CalcBDFTTopDIB SINGLE,
    CalcCuFtTotalVol SINGLE,
    CalcBDFTGrossVol SINGLE,
    CalcBDFTNetVol SINGLE,
    CalcCUFTGrossVol SINGLE,
    CalcCUFTNetMerchVol SINGLE,
    CalcMerchCordwoodVol SINGLE,
    CalcCUFTGrossSecondMerchVol SINGLE,
    CalcCUFTNetSecondMerchVol SINGLE,
    CalcSecondCordwoodVol SINGLE,
    CalcGrossInterNatQtrBDFTVol SINGLE,
    CalcNetInterNatQtrBDFTVol SINGLE,
    CalcGrossSecondBDFTVol SINGLE,
    CalcNetSecondBDFTVol SINGLE,
    CalcStumpVol SINGLE,
    CalcTipVol SINGLE,
    CalcFormClass SINGLE,
    CalcTreeSDI SINGLE,
    CalcGrnBioAboveGroundTotLB SINGLE,
    CalcGrnBioMerchStemWoodLB SINGLE,
    CalcGrnBioMerchStemBarkLB SINGLE,
    CalcGrnBioFoliageLB SINGLE,
    CalcGrnBioRootsLB SINGLE,
    CalcGrnBioBranchesLB SINGLE,
    CalcGrnBioCrownLB SINGLE,
    CalcGrnBioMerchStemWoodBarkLB SINGLE,
    NormDBH SINGLE,
    NormBA SINGLE,
    NormTotalHeight SINGLE,
    NormCUFTHeight SINGLE,
    NormCUFTDefect SINGLE,
    NormCUFTTopDOB SINGLE,
    NormCUFTGrossVol SINGLE,
    NormBDFTHeight SINGLE,
    NormBDFTDefect SINGLE,
    NormBDFTTopDOB SINGLE,
    NormBDFTGrossVol SINGLE,
    NormFormClass SINGLE,
    NormTreeSDI SINGLE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

CREATE TABLE RegenMeasurements (
    MeasurementID GUID PRIMARY KEY,
    RegenMeasKey TEXT(255) COLLATE NOCASE,
    PlotID GUID,
    PlotKey TEXT(255) COLLATE NOCASE,
    ProjectPeriodID GUID,
    PlotNumber LONG,
    MinorPlot SHORT,
    SpeciesCode SHORT,
    IDBH SHORT,
    StemCount LONG,
    Remarks TEXT(255) COLLATE NOCASE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

CREATE TABLE RegenCustomMeasurements (
    MeasurementID GUID PRIMARY KEY,
    RegenMeasKey TEXT(255) COLLATE NOCASE,
    CropCount SHORT);

-- CalculationID is the regeneration measurement's ID.
CREATE TABLE RegenCalculations (
    CalculationID GUID PRIMARY KEY,
    RegenMeasKey TEXT(255) COLLATE NOCASE,
    PerAcreExpansion SINGLE,
    CalcDBH SINGLE,
    CalcBA SINGLE,
    CalcRegenSDI SINGLE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

-- Analysis projects and runs.
CREATE TABLE AnalysisProjects (
    ProjectID GUID PRIMARY KEY,
    Description TEXT(255) COLLATE NOCASE,
    TUNSize LONG,
    TUNFileName TEXT(255) COLLATE NOCASE,
    REFFileName TEXT(255) COLLATE NOCASE,
    CFIDataPathName TEXT(255) COLLATE NOCASE,
    ProjectPathName TEXT(255) COLLATE NOCASE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

CREATE TABLE AnalysisProjectGenerators (
    ID GUID PRIMARY KEY,
    ProjectID GUID,
    FileName TEXT(255) COLLATE NOCASE);

CREATE TABLE AnalysisRuns (
    RunID GUID PRIMARY KEY,
    ProjectID GUID,
    Title TEXT(255) COLLATE NOCASE,
    Description TEXT(255) COLLATE NOCASE,
    SelectedMeasurementYear LONG,
    VolumeKey SHORT,
    VolumeSelection SHORT,
    ReportOption LONG,
    MeasurementUnit SHORT,
    PlotSelectionBasis SHORT,
    PlotList MEMO,
    SeedlingMaxDBH SHORT,
    SaplingMaxDBH SHORT,
    PoletimberMaxDBH SHORT,
    SmallSawMaxDBH SHORT,
    LargeSawMaxDBH SHORT,
    FootNote1 TEXT(255) COLLATE NOCASE,
    FootNote2 TEXT(255) COLLATE NOCASE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

CREATE TABLE AnalysisRunSpecifications (
    SpecificationID GUID PRIMARY KEY,
    RunID GUID,
    ProjectPeriodID GUID,
    ColumnID GUID,
    ComparisonTypeID LONG,
    SpecificationNumber LONG,
    ValueSet TEXT(255) COLLATE NOCASE,
    Created DATETIME,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG);

-- FVS stand table of the analysis runs; groups copy the All_Plots rows.
CREATE TABLE FVS_StandInit (
    Stand_ID TEXT(255) COLLATE NOCASE,
    PlotNumber LONG,
    Variant TEXT(255) COLLATE NOCASE,
    Inv_Year LONG,
    Groups TEXT(255) COLLATE NOCASE,
    AddFiles TEXT(255) COLLATE NOCASE,
    FVSKeywords TEXT(255) COLLATE NOCASE,
    Latitude DOUBLE,
    Longitude DOUBLE,
    Region LONG,
    Forest LONG,
    District LONG,
    Compartment LONG,
    Location LONG,
    Ecoregion TEXT(255) COLLATE NOCASE,
    PV_Code TEXT(255) COLLATE NOCASE,
    PV_Ref_Code LONG,
    Age LONG,
    Aspect DOUBLE,
    Slope DOUBLE,
    Elevation DOUBLE,
    ElevFt DOUBLE,
    Basal_Area_Factor DOUBLE,
    Inv_Plot_Size DOUBLE,
    Brk_DBH DOUBLE,
    Num_Plots LONG,
    NonStk_Plots LONG,
    Sam_Wt DOUBLE,
    Stk_Pcnt DOUBLE,
    DG_Trans LONG,
    DG_Measure LONG,
    HTG_Trans LONG,
    HTG_Measure LONG,
    Mort_Measure LONG,
    Max_BA DOUBLE,
    Max_SDI DOUBLE,
    Site_Species TEXT(255) COLLATE NOCASE,
    Site_Index DOUBLE,
    Model_Type LONG,
    Physio_Region LONG,
    Forest_Type LONG,
    State LONG,
    County LONG,
    Fuel_Model LONG,
    Fuel_0_25_H DOUBLE,
    Fuel_25_1_H DOUBLE,
    Fuel_1_3_H DOUBLE,
    Fuel_3_6_H DOUBLE,
    Fuel_6_12_H DOUBLE,
    Fuel_12_20_H DOUBLE,
    Fuel_20_35_H DOUBLE,
    Fuel_35_50_H DOUBLE,
    Fuel_gt_50_H DOUBLE,
    Fuel_0_25_S DOUBLE,
    Fuel_25_1_S DOUBLE,
    Fuel_1_3_S DOUBLE,
    Fuel_3_6_S DOUBLE,
    Fuel_6_12_S DOUBLE,
    Fuel_12_20_S DOUBLE,
    Fuel_20_35_S DOUBLE,
    Fuel_35_50_S DOUBLE,
    Fuel_gt_50_S DOUBLE,
    Fuel_Litter DOUBLE,
    Fuel_Duff DOUBLE,
    Photo_Ref LONG,
    Photo_code TEXT(255) COLLATE NOCASE);

CREATE TABLE FVS_GroupAddFilesAndKeywords (
    Groups TEXT(255) COLLATE NOCASE,
    Addfiles TEXT(255) COLLATE NOCASE,
    FVSKeywords TEXT(255) COLLATE NOCASE);

CREATE TABLE SavedQueries (
    Name TEXT PRIMARY KEY COLLATE NOCASE,
    SQL MEMO);

INSERT INTO SavedQueries (Name, SQL) VALUES ('GetProjectID',
'SELECT Projects.ProjectID
FROM Projects;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('GetProjectInformation',
'SELECT Regions.RegionName, Agencies.AgencyName, Reservations.ReservationName, Projects.TypeID, Projects.Description
FROM ((Projects LEFT JOIN Reservations ON Projects.ReservationID = Reservations.ReservationID) LEFT JOIN Agencies ON Reservations.AgencyID = Agencies.AgencyID) LEFT JOIN Regions ON Agencies.RegionID = Regions.RegionID;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_ProjectExists',
'PARAMETERS ProjectID Guid;
SELECT Count(Projects.ProjectID) AS ProjectCount
FROM Projects
WHERE (((Projects.ProjectID)=[ProjectID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_TreeMeasurementsColumns',
'SELECT AppColumns.ColumnName
FROM AppTables INNER JOIN AppColumns ON AppTables.ID = AppColumns.TableID
WHERE (((AppTables.TableName)=''TreeMeasurements'') AND ((AppColumns.ColumnName) In (''TreeHistory'',''TreeClass'',''TreeStatus'')));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetMeasurementPeriods',
'PARAMETERS ProjectID Guid;
SELECT ProjectMeasurementPeriods.ProjectPeriodID
FROM ProjectMeasurementPeriods
WHERE (((ProjectMeasurementPeriods.ProjectID)=[ProjectID]))
ORDER BY ProjectMeasurementPeriods.PeriodNumber, ProjectMeasurementPeriods.PlannedStartDate;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetPeriod',
'PARAMETERS PeriodID Guid;
SELECT ProjectMeasurementPeriods.ProjectPeriodID, ProjectMeasurementPeriods.ProjectID, ProjectMeasurementPeriods.PeriodNumber, ProjectMeasurementPeriods.PeriodDescription, ProjectMeasurementPeriods.PlannedStartDate, ProjectMeasurementPeriods.PlannedEndDate, ProjectMeasurementPeriods.ActualStartDate, ProjectMeasurementPeriods.ActualEndDate
FROM ProjectMeasurementPeriods
WHERE (((ProjectMeasurementPeriods.ProjectPeriodID)=[PeriodID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_PeriodExists',
'PARAMETERS PeriodID Guid;
SELECT Count(ProjectMeasurementPeriods.ProjectPeriodID) AS PeriodCount
FROM ProjectMeasurementPeriods
WHERE (((ProjectMeasurementPeriods.ProjectPeriodID)=[PeriodID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('RegionExists',
'PARAMETERS RegionID Guid;
SELECT Count(Regions.RegionID) AS RegionCount
FROM Regions
WHERE (((Regions.RegionID)=[RegionID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetSpeciesName',
'PARAMETERS SpeciesCode Short;
SELECT Species.SpeciesName
FROM Species
WHERE (((Species.SpeciesCode)=[SpeciesCode]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetSpecies',
'PARAMETERS SpeciesCode Short;
SELECT Species.SpeciesID, Species.SpeciesCode, Species.SpeciesName, Species.CoopSpeciesCode, Species.NickName, Species.Family, Species.Genus, Species.Species
FROM Species
WHERE (((Species.SpeciesCode)=[SpeciesCode]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetMerchStandards',
'PARAMETERS SpeciesCode Short;
SELECT SpeciesMerchantabilityStandards.SpeciesCode AS Species_Code, SpeciesMerchantabilityStandards.BIAProjectID, SpeciesMerchantabilityStandards.WoodlandKey AS Woodland_Key, SpeciesMerchantabilityStandards.CFIIndex AS CFI_Index, SpeciesMerchantabilityStandards.CUFTTopDOB AS CUFT_Top_DOB, SpeciesMerchantabilityStandards.BDFTTopDOB AS BDFT_Top_DOB, SpeciesMerchantabilityStandards.FrequencyMinDBH AS DBH_Frequency_Min, SpeciesMerchantabilityStandards.BasalAreaMinDBH AS DBH_BasalArea_Min, SpeciesMerchantabilityStandards.CUFTMinDBH AS CUFT_Min_DBH, SpeciesMerchantabilityStandards.BDFTMinDBH AS BDFT_Min_DBH, SpeciesMerchantabilityStandards.LogLength AS Log_Length, SpeciesMerchantabilityStandards.VolumeEquation AS Volume_Equation, SpeciesMerchantabilityStandards.ScaleRule AS Scale_Rule, SpeciesMerchantabilityStandards.TaperCoop AS Taper_Coop, SpeciesMerchantabilityStandards.TaperCoopSubregion AS Taper_Coop_Subregion, SpeciesMerchantabilityStandards.SiteIndexEquation AS Site_Index_Equation, SpeciesMerchantabilityStandards.FormClassEquation AS Form_Class_Equation, SpeciesMerchantabilityStandards.TotalHeightEquation AS Total_Height_Equation, SpeciesMerchantabilityStandards.CUFTHeightEquation AS CUFT_Height_Equation, SpeciesMerchantabilityStandards.BDFTHeightEquation AS BDFT_Height_Equation
FROM SpeciesMerchantabilityStandards
WHERE (((SpeciesMerchantabilityStandards.SpeciesCode)=[SpeciesCode]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('APPCOLUMN_GetAppColumns',
'SELECT AppColumns.ID, AppColumns.TableID, AppTables.TableName, AppColumns.DataTypeID, AppColumns.CategoryTypeID, AppColumns.ColumnName, AppColumns.Description, AppColumns.Active
FROM AppTables INNER JOIN AppColumns ON AppTables.ID = AppColumns.TableID
ORDER BY AppColumns.TableID, AppColumns.ColumnName;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('APPCOLUMN_GetAppColumn',
'PARAMETERS [ID] Guid;
SELECT AppColumns.ID, AppColumns.TableID, AppTables.TableName, AppColumns.DataTypeID, AppColumns.CategoryTypeID, AppColumns.ColumnName, AppColumns.Description, AppColumns.Active
FROM AppTables INNER JOIN AppColumns ON AppTables.ID = AppColumns.TableID
WHERE (((AppColumns.ID)=[ID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('GetAppColumnCodes',
'PARAMETERS ColumnID Guid;
SELECT AppColumnCodes.Code, AppColumnCodes.CodeLabel
FROM AppColumnCodes
WHERE (((AppColumnCodes.ColumnID)=[ColumnID]))
ORDER BY AppColumnCodes.Code;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('BO_UpdateAppColumns',
'PARAMETERS ColumnID Guid, Active Bit;
UPDATE AppColumns SET AppColumns.Active = [Active]
WHERE (((AppColumns.ID)=[ColumnID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_GetPlotMeasurementsForPeriod',
'PARAMETERS PlotID Guid, PeriodID Guid;
SELECT PlotMeasurements.MeasurementID, PlotMeasurements.PlotMeasKey, PlotMeasurements.MeasurementDate, PlotMeasurements.PlotStatus, PlotMeasurements.Crew, PlotMeasurements.LastGrowingSeason, PlotMeasurements.GMP, PlotMeasurements.ForestClassification, PlotMeasurements.StockabilityFactor, PlotMeasurements.StandAge, PlotMeasurements.CalcSiteIndex, PlotMeasurements.PlotRemarks, PlotCustomMeasurements.CanopyClosure
FROM PlotMeasurements LEFT JOIN PlotCustomMeasurements ON PlotMeasurements.MeasurementID = PlotCustomMeasurements.MeasurementID
WHERE (((PlotMeasurements.PlotID)=[PlotID]) AND ((PlotMeasurements.ProjectPeriodID)=[PeriodID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_UpdatePlotMeasurement',
'PARAMETERS PlotID Guid, PeriodID Guid, PlotMeasKey Text ( 255 ), PlotKey Text ( 255 ), PeriodNumber Short, MeasurementDate DateTime, PlotStatus Short, Crew Text ( 255 ), LastGrowingSeason Short, GMP Short, ForestClassification Short, StockabilityFactor Single, StandAge Short, CalcSiteIndex Short, PlotRemarks Text ( 255 ), CanopyClosure Short, Created DateTime, Updated DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE PlotMeasurements INNER JOIN PlotCustomMeasurements ON PlotMeasurements.MeasurementID = PlotCustomMeasurements.MeasurementID SET PlotMeasurements.PlotMeasKey = [PlotMeasKey], PlotMeasurements.PlotKey = [PlotKey], PlotMeasurements.PeriodNumber = [PeriodNumber], PlotMeasurements.MeasurementDate = [MeasurementDate], PlotMeasurements.PlotStatus = [PlotStatus], PlotMeasurements.Crew = [Crew], PlotMeasurements.LastGrowingSeason = [LastGrowingSeason], PlotMeasurements.GMP = [GMP], PlotMeasurements.ForestClassification = [ForestClassification], PlotMeasurements.StockabilityFactor = [StockabilityFactor], PlotMeasurements.StandAge = [StandAge], PlotMeasurements.CalcSiteIndex = [CalcSiteIndex], PlotMeasurements.PlotRemarks = [PlotRemarks], PlotMeasurements.Created = [Created], PlotMeasurements.Updated = [Updated], PlotMeasurements.UpdUser = [UpdUser], PlotMeasurements.RetrievalID = [RetrievalID], PlotCustomMeasurements.PlotMeasKey = [PlotMeasKey], PlotCustomMeasurements.CanopyClosure = [CanopyClosure]
WHERE (((PlotMeasurements.PlotID)=[PlotID]) AND ((PlotMeasurements.ProjectPeriodID)=[PeriodID]));');

-- Process lists are read by ordinal: plot rows have the plot and period columns at 0-29 and the
-- measurements from 30; tree rows the tree columns at 0-11, the 50 calculations at 12-61 and the
-- measurements from 62; regeneration rows the 4 calculations at 0-3 and the rest from 4. Rows of
-- one plot or tree come together, one per measured period.

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_GetProcessPlotList',
'SELECT Plots.PlotID, Plots.PlotKey, Plots.ProjectID, Plots.PlotNumber, Plots.PlotTypeID, Plots.StateCode, Plots.CountyCode, Plots.ManagementUnit, Plots.Compartment, Plots.QuadSheet, Plots.Elevation, Plots.Aspect, Plots.SlopePercent, Plots.SlopePosition, Plots.HabitatType, Plots.Landform, Plots.SoilCode, Plots.UTMNorthingCoordinate, Plots.UTMEastingCoordinate, Plots.UTMZone, Plots.PerAcreExpansion, Plots.Created, Plots.Updated, Plots.UpdUser, Plots.RetrievalID, Plots.IsDeleted, PlotMeasurements.ProjectPeriodID, PlotMeasurements.PeriodNumber, ProjectMeasurementPeriods.PeriodDescription, CLng(Year([PlannedStartDate])) AS PeriodYear, PlotMeasurements.MeasurementID, PlotMeasurements.PlotMeasKey, PlotMeasurements.MeasurementDate, PlotMeasurements.PlotStatus, PlotMeasurements.Crew, PlotMeasurements.LastGrowingSeason, PlotMeasurements.GMP, PlotMeasurements.ForestClassification, PlotMeasurements.StockabilityFactor, PlotMeasurements.StandAge, PlotMeasurements.CalcSiteIndex, PlotMeasurements.PlotRemarks, PlotCustomMeasurements.CanopyClosure
FROM (Plots INNER JOIN (PlotMeasurements LEFT JOIN PlotCustomMeasurements ON PlotMeasurements.MeasurementID = PlotCustomMeasurements.MeasurementID) ON Plots.PlotID = PlotMeasurements.PlotID) INNER JOIN ProjectMeasurementPeriods ON PlotMeasurements.ProjectPeriodID = ProjectMeasurementPeriods.ProjectPeriodID
WHERE (((Plots.IsDeleted)=False))
ORDER BY Plots.PlotNumber, PlotMeasurements.PeriodNumber;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_GetProcessPlotListKeyed',
'PARAMETERS PlotKey Text ( 255 );
SELECT Plots.PlotID, Plots.PlotKey, Plots.ProjectID, Plots.PlotNumber, Plots.PlotTypeID, Plots.StateCode, Plots.CountyCode, Plots.ManagementUnit, Plots.Compartment, Plots.QuadSheet, Plots.Elevation, Plots.Aspect, Plots.SlopePercent, Plots.SlopePosition, Plots.HabitatType, Plots.Landform, Plots.SoilCode, Plots.UTMNorthingCoordinate, Plots.UTMEastingCoordinate, Plots.UTMZone, Plots.PerAcreExpansion, Plots.Created, Plots.Updated, Plots.UpdUser, Plots.RetrievalID, Plots.IsDeleted, PlotMeasurements.ProjectPeriodID, PlotMeasurements.PeriodNumber, ProjectMeasurementPeriods.PeriodDescription, CLng(Year([PlannedStartDate])) AS PeriodYear, PlotMeasurements.MeasurementID, PlotMeasurements.PlotMeasKey, PlotMeasurements.MeasurementDate, PlotMeasurements.PlotStatus, PlotMeasurements.Crew, PlotMeasurements.LastGrowingSeason, PlotMeasurements.GMP, PlotMeasurements.ForestClassification, PlotMeasurements.StockabilityFactor, PlotMeasurements.StandAge, PlotMeasurements.CalcSiteIndex, PlotMeasurements.PlotRemarks, PlotCustomMeasurements.CanopyClosure
FROM (Plots INNER JOIN (PlotMeasurements LEFT JOIN PlotCustomMeasurements ON PlotMeasurements.MeasurementID = PlotCustomMeasurements.MeasurementID) ON Plots.PlotID = PlotMeasurements.PlotID) INNER JOIN ProjectMeasurementPeriods ON PlotMeasurements.ProjectPeriodID = ProjectMeasurementPeriods.ProjectPeriodID
WHERE (((Plots.PlotKey)=[PlotKey]) AND ((Plots.IsDeleted)=False))
ORDER BY Plots.PlotNumber, PlotMeasurements.PeriodNumber;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetTreeById',
'PARAMETERS TreeID Guid;
SELECT Trees.TreeID, Trees.PlotID, Trees.PlotKey, Trees.PlotNumber, Trees.TreeNumber, Trees.TreeKey, Trees.SpeciesCode, Species.SpeciesName, Trees.Created, Trees.Updated, Trees.UpdUser
FROM Trees LEFT JOIN Species ON Trees.SpeciesCode = Species.SpeciesCode
WHERE (((Trees.TreeID)=[TreeID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetTreeByKey',
'PARAMETERS TreeKey Text ( 255 );
SELECT Trees.TreeID, Trees.PlotID, Trees.PlotKey, Trees.PlotNumber, Trees.TreeNumber, Trees.TreeKey, Trees.SpeciesCode, Species.SpeciesName, Trees.Created, Trees.Updated, Trees.UpdUser
FROM Trees LEFT JOIN Species ON Trees.SpeciesCode = Species.SpeciesCode
WHERE (((Trees.TreeKey)=[TreeKey]));');

-- A tree's measurements are found through its row in Trees, so a renumbered tree (new TreeKey)
-- keeps them; its calculations are the rows whose CalculationID is a measurement's ID.

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_GetTreeMeasurementsForPeriodByKey',
'PARAMETERS TreeKey Text ( 255 ), PeriodID Guid;
SELECT TreeMeasurements.MeasurementID, TreeMeasurements.TreeMeasKey, TreeMeasurements.MinorPlot, TreeMeasurements.TreeHistory, TreeMeasurements.IDBH, TreeMeasurements.TotalHeight, TreeMeasurements.TreeAge, TreeMeasurements.CrownRatio, TreeMeasurements.CUFTDefect, TreeMeasurements.BDFTDefect, TreeMeasurements.CUFTMerchHeight, TreeMeasurements.BDFTMerchHeight, TreeMeasurements.CUFTMerchTopDOB, TreeMeasurements.BDFTMerchTopDOB, TreeMeasurements.SIAge, TreeMeasurements.SISpecies, TreeMeasurements.SITotalHeight, TreeMeasurements.Problem1, TreeMeasurements.Severity1, TreeMeasurements.Problem2, TreeMeasurements.Severity2, TreeMeasurements.Problem3, TreeMeasurements.Severity3, TreeMeasurements.DMUML, TreeMeasurements.DMR, TreeMeasurements.TreeRemarks, TreeCustomMeasurements.SnagStructureClass
FROM Trees INNER JOIN (TreeMeasurements LEFT JOIN TreeCustomMeasurements ON TreeMeasurements.MeasurementID = TreeCustomMeasurements.MeasurementID) ON Trees.TreeID = TreeMeasurements.TreeID
WHERE (((Trees.TreeKey)=[TreeKey]) AND ((TreeMeasurements.ProjectPeriodID)=[PeriodID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetTreeCalculationsForPeriodByKey',
'PARAMETERS TreeKey Text ( 255 ), PeriodID Guid;
SELECT TreeCalculations.PerAcreExpansion, TreeCalculations.CalcDBH, TreeCalculations.CalcBA, TreeCalculations.CalcTotalHeight, TreeCalculations.CalcCUFTHeight, TreeCalculations.CalcCUFTDefect, TreeCalculations.CalcCUFTTopDOB, TreeCalculations.CalcCUFTTopDIB, TreeCalculations.CalcBDFTHeight, TreeCalculations.CalcBDFTDefect, TreeCalculations.CalcBDFTTopDOB, TreeCalculations.CalcBDFTTopDIB, TreeCalculations.CalcCuFtTotalVol, TreeCalculations.CalcBDFTGrossVol, TreeCalculations.CalcBDFTNetVol, TreeCalculations.CalcCUFTGrossVol, TreeCalculations.CalcCUFTNetMerchVol, TreeCalculations.CalcMerchCordwoodVol, TreeCalculations.CalcCUFTGrossSecondMerchVol, TreeCalculations.CalcCUFTNetSecondMerchVol, TreeCalculations.CalcSecondCordwoodVol, TreeCalculations.CalcGrossInterNatQtrBDFTVol, TreeCalculations.CalcNetInterNatQtrBDFTVol, TreeCalculations.CalcGrossSecondBDFTVol, TreeCalculations.CalcNetSecondBDFTVol, TreeCalculations.CalcStumpVol, TreeCalculations.CalcTipVol, TreeCalculations.CalcFormClass, TreeCalculations.CalcTreeSDI, TreeCalculations.CalcGrnBioAboveGroundTotLB, TreeCalculations.CalcGrnBioMerchStemWoodLB, TreeCalculations.CalcGrnBioMerchStemBarkLB, TreeCalculations.CalcGrnBioFoliageLB, TreeCalculations.CalcGrnBioRootsLB, TreeCalculations.CalcGrnBioBranchesLB, TreeCalculations.CalcGrnBioCrownLB, TreeCalculations.CalcGrnBioMerchStemWoodBarkLB, TreeCalculations.NormDBH, TreeCalculations.NormBA, TreeCalculations.NormTotalHeight, TreeCalculations.NormCUFTHeight, TreeCalculations.NormCUFTDefect, TreeCalculations.NormCUFTTopDOB, TreeCalculations.NormCUFTGrossVol, TreeCalculations.NormBDFTHeight, TreeCalculations.NormBDFTDefect, TreeCalculations.NormBDFTTopDOB, TreeCalculations.NormBDFTGrossVol, TreeCalculations.NormFormClass, TreeCalculations.NormTreeSDI
FROM (Trees INNER JOIN TreeMeasurements ON Trees.TreeID = TreeMeasurements.TreeID) INNER JOIN TreeCalculations ON TreeMeasurements.MeasurementID = TreeCalculations.CalculationID
WHERE (((Trees.TreeKey)=[TreeKey]) AND ((TreeMeasurements.ProjectPeriodID)=[PeriodID]));');

-- A tree whose number is unchanged is found by its key; a renumbered tree (new key) by its ID.
INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_UpdateTreeByKey',
'PARAMETERS TreeID Guid, PlotID Guid, PlotKey Text ( 255 ), PlotNumber Long, TreeKey Text ( 255 ), TreeNumber Short, SpeciesCode Short, CreatedDate DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE Trees SET Trees.PlotID = [PlotID], Trees.PlotKey = [PlotKey], Trees.PlotNumber = [PlotNumber], Trees.TreeKey = [TreeKey], Trees.TreeNumber = [TreeNumber], Trees.SpeciesCode = [SpeciesCode], Trees.Created = [CreatedDate], Trees.Updated = [UpdatedDate], Trees.UpdUser = [UpdUser], Trees.RetrievalID = [RetrievalID]
WHERE (((Trees.TreeKey)=[TreeKey]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_UpdateTreeById',
'PARAMETERS TreeID Guid, PlotID Guid, PlotKey Text ( 255 ), PlotNumber Long, TreeKey Text ( 255 ), TreeNumber Short, SpeciesCode Short, CreatedDate DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE Trees SET Trees.PlotID = [PlotID], Trees.PlotKey = [PlotKey], Trees.PlotNumber = [PlotNumber], Trees.TreeKey = [TreeKey], Trees.TreeNumber = [TreeNumber], Trees.SpeciesCode = [SpeciesCode], Trees.Created = [CreatedDate], Trees.Updated = [UpdatedDate], Trees.UpdUser = [UpdUser], Trees.RetrievalID = [RetrievalID]
WHERE (((Trees.TreeID)=[TreeID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_UpdateTreeMeasurement',
'PARAMETERS TreeID Guid, PeriodID Guid, TreeMeasKey Text ( 255 ), TreeKey Text ( 255 ), PeriodNumber Short, MinorPlot Short, TreeHistory Short, IDBH Short, TotalHeight Short, TreeAge Short, CrownRatio Short, CUFTDefect Short, BDFTDefect Short, CUFTMerchHeight Short, BDFTMerchHeight Short, CUFTMerchTopDOB Short, BDFTMerchTopDOB Short, SIAge Short, SISpecies Short, SITotalHeight Short, Problem1 Short, Severity1 Short, Problem2 Short, Severity2 Short, Problem3 Short, Severity3 Short, DMUML Short, DMR Short, TreeRemarks Text ( 255 ), SnagStructureClass Short, CreatedDate DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE TreeMeasurements INNER JOIN TreeCustomMeasurements ON TreeMeasurements.MeasurementID = TreeCustomMeasurements.MeasurementID SET TreeMeasurements.TreeMeasKey = [TreeMeasKey], TreeMeasurements.TreeKey = [TreeKey], TreeMeasurements.PeriodNumber = [PeriodNumber], TreeMeasurements.MinorPlot = [MinorPlot], TreeMeasurements.TreeHistory = [TreeHistory], TreeMeasurements.IDBH = [IDBH], TreeMeasurements.TotalHeight = [TotalHeight], TreeMeasurements.TreeAge = [TreeAge], TreeMeasurements.CrownRatio = [CrownRatio], TreeMeasurements.CUFTDefect = [CUFTDefect], TreeMeasurements.BDFTDefect = [BDFTDefect], TreeMeasurements.CUFTMerchHeight = [CUFTMerchHeight], TreeMeasurements.BDFTMerchHeight = [BDFTMerchHeight], TreeMeasurements.CUFTMerchTopDOB = [CUFTMerchTopDOB], TreeMeasurements.BDFTMerchTopDOB = [BDFTMerchTopDOB], TreeMeasurements.SIAge = [SIAge], TreeMeasurements.SISpecies = [SISpecies], TreeMeasurements.SITotalHeight = [SITotalHeight], TreeMeasurements.Problem1 = [Problem1], TreeMeasurements.Severity1 = [Severity1], TreeMeasurements.Problem2 = [Problem2], TreeMeasurements.Severity2 = [Severity2], TreeMeasurements.Problem3 = [Problem3], TreeMeasurements.Severity3 = [Severity3], TreeMeasurements.DMUML = [DMUML], TreeMeasurements.DMR = [DMR], TreeMeasurements.TreeRemarks = [TreeRemarks], TreeMeasurements.Created = [CreatedDate], TreeMeasurements.Updated = [UpdatedDate], TreeMeasurements.UpdUser = [UpdUser], TreeMeasurements.RetrievalID = [RetrievalID], TreeCustomMeasurements.TreeMeasKey = [TreeMeasKey], TreeCustomMeasurements.SnagStructureClass = [SnagStructureClass]
WHERE (((TreeMeasurements.TreeID)=[TreeID]) AND ((TreeMeasurements.ProjectPeriodID)=[PeriodID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_AddTreeCalculation',
'PARAMETERS TreeCalculationID Guid, TreeMeasKey Text ( 255 ), CreatedDate DateTime;
INSERT INTO TreeCalculations ( CalculationID, TreeMeasKey, Created )
SELECT [TreeCalculationID] AS Expr1, [TreeMeasKey] AS Expr2, [CreatedDate] AS Expr3;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_UpdateTreeCalculation',
'PARAMETERS TreeMeasKey Text ( 255 ), PerAcreExpansion Single, CalcDBH Single, CalcBA Single, CalcTotalHeight Single, CalcCUFTHeight Single, CalcCUFTDefect Single, CalcCUFTTopDOB Single, CalcCUFTTopDIB Single, CalcBDFTHeight Single, CalcBDFTDefect Single, CalcBDFTTopDOB Single, CalcBDFTTopDIB Single, CalcCuFtTotalVol Single, CalcBDFTGrossVol Single, CalcBDFTNetVol Single, CalcCUFTGrossVol Single, CalcCUFTNetMerchVol Single, CalcMerchCordwoodVol Single, CalcCUFTGrossSecondMerchVol Single, CalcCUFTNetSecondMerchVol Single, CalcSecondCordwoodVol Single, CalcGrossInterNatQtrBDFTVol Single, CalcNetInterNatQtrBDFTVol Single, CalcGrossSecondBDFTVol Single, CalcNetSecondBDFTVol Single, CalcStumpVol Single, CalcTipVol Single, CalcFormClass Single, CalcTreeSDI Single, CalcGrnBioAboveGroundTotLB Single, CalcGrnBioMerchStemWoodLB Single, CalcGrnBioMerchStemBarkLB Single, CalcGrnBioFoliageLB Single, CalcGrnBioRootsLB Single, CalcGrnBioBranchesLB Single, CalcGrnBioCrownLB Single, CalcGrnBioMerchStemWoodBarkLB Single, NormDBH Single, NormBA Single, NormTotalHeight Single, NormCUFTHeight Single, NormCUFTDefect Single, NormCUFTTopDOB Single, NormCUFTGrossVol Single, NormBDFTHeight Single, NormBDFTDefect Single, NormBDFTTopDOB Single, NormBDFTGrossVol Single, NormFormClass Single, NormTreeSDI Single, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE TreeMeasurements INNER JOIN TreeCalculations ON TreeMeasurements.MeasurementID = TreeCalculations.CalculationID SET TreeCalculations.TreeMeasKey = [TreeMeasKey], TreeCalculations.PerAcreExpansion = [PerAcreExpansion], TreeCalculations.CalcDBH = [CalcDBH], TreeCalculations.CalcBA = [CalcBA], TreeCalculations.CalcTotalHeight = [CalcTotalHeight], TreeCalculations.CalcCUFTHeight = [CalcCUFTHeight], TreeCalculations.CalcCUFTDefect = [CalcCUFTDefect], TreeCalculations.CalcCUFTTopDOB = [CalcCUFTTopDOB], TreeCalculations.CalcCUFTTopDIB = [CalcCUFTTopDIB], TreeCalculations.CalcBDFTHeight = [CalcBDFTHeight], TreeCalculations.CalcBDFTDefect = [CalcBDFTDefect], TreeCalculations.CalcBDFTTopDOB = [CalcBDFTTopDOB], TreeCalculations.CalcBDFTTopDIB = [CalcBDFTTopDIB], TreeCalculations.CalcCuFtTotalVol = [CalcCuFtTotalVol], TreeCalculations.CalcBDFTGrossVol = [CalcBDFTGrossVol], TreeCalculations.CalcBDFTNetVol = [CalcBDFTNetVol], TreeCalculations.CalcCUFTGrossVol = [CalcCUFTGrossVol], TreeCalculations.CalcCUFTNetMerchVol = [CalcCUFTNetMerchVol], TreeCalculations.CalcMerchCordwoodVol = [CalcMerchCordwoodVol], TreeCalculations.CalcCUFTGrossSecondMerchVol = [CalcCUFTGrossSecondMerchVol], TreeCalculations.CalcCUFTNetSecondMerchVol = [CalcCUFTNetSecondMerchVol], TreeCalculations.CalcSecondCordwoodVol = [CalcSecondCordwoodVol], TreeCalculations.CalcGrossInterNatQtrBDFTVol = [CalcGrossInterNatQtrBDFTVol], TreeCalculations.CalcNetInterNatQtrBDFTVol = [CalcNetInterNatQtrBDFTVol], TreeCalculations.CalcGrossSecondBDFTVol = [CalcGrossSecondBDFTVol], TreeCalculations.CalcNetSecondBDFTVol = [CalcNetSecondBDFTVol], TreeCalculations.CalcStumpVol = [CalcStumpVol], TreeCalculations.CalcTipVol = [CalcTipVol], TreeCalculations.CalcFormClass = [CalcFormClass], TreeCalculations.CalcTreeSDI = [CalcTreeSDI], TreeCalculations.CalcGrnBioAboveGroundTotLB = [CalcGrnBioAboveGroundTotLB], TreeCalculations.CalcGrnBioMerchStemWoodLB = [CalcGrnBioMerchStemWoodLB], TreeCalculations.CalcGrnBioMerchStemBarkLB = [CalcGrnBioMerchStemBarkLB], TreeCalculations.CalcGrnBioFoliageLB = [CalcGrnBioFoliageLB], TreeCalculations.CalcGrnBioRootsLB = [CalcGrnBioRootsLB], TreeCalculations.CalcGrnBioBranchesLB = [CalcGrnBioBranchesLB], TreeCalculations.CalcGrnBioCrownLB = [CalcGrnBioCrownLB], TreeCalculations.CalcGrnBioMerchStemWoodBarkLB = [CalcGrnBioMerchStemWoodBarkLB], TreeCalculations.NormDBH = [NormDBH], TreeCalculations.NormBA = [NormBA], TreeCalculations.NormTotalHeight = [NormTotalHeight], TreeCalculations.NormCUFTHeight = [NormCUFTHeight], TreeCalculations.NormCUFTDefect = [NormCUFTDefect], TreeCalculations.NormCUFTTopDOB = [NormCUFTTopDOB], TreeCalculations.NormCUFTGrossVol = [NormCUFTGrossVol], TreeCalculations.NormBDFTHeight = [NormBDFTHeight], TreeCalculations.NormBDFTDefect = [NormBDFTDefect], TreeCalculations.NormBDFTTopDOB = [NormBDFTTopDOB], TreeCalculations.NormBDFTGrossVol = [NormBDFTGrossVol], TreeCalculations.NormFormClass = [NormFormClass], TreeCalculations.NormTreeSDI = [NormTreeSDI], TreeCalculations.Updated = [UpdatedDate], TreeCalculations.UpdUser = [UpdUser], TreeCalculations.RetrievalID = [RetrievalID]
WHERE (((TreeMeasurements.TreeMeasKey)=[TreeMeasKey]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_TreeCalculationExistsInPeriod',
'PARAMETERS TreeID Guid, PeriodID Guid;
SELECT TreeCalculations.CalculationID
FROM TreeMeasurements INNER JOIN TreeCalculations ON TreeMeasurements.MeasurementID = TreeCalculations.CalculationID
WHERE (((TreeMeasurements.TreeID)=[TreeID]) AND ((TreeMeasurements.ProjectPeriodID)=[PeriodID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_GetProcessTreeList',
'PARAMETERS PlotKey Text ( 255 );
SELECT Trees.TreeID, Trees.PlotID, Trees.PlotNumber, Trees.TreeKey, Trees.PlotKey, Trees.TreeNumber, Trees.SpeciesCode, Species.SpeciesName, Trees.Created, Trees.Updated, Trees.UpdUser, TreeMeasurements.ProjectPeriodID, TreeCalculations.PerAcreExpansion, TreeCalculations.CalcDBH, TreeCalculations.CalcBA, TreeCalculations.CalcTotalHeight, TreeCalculations.CalcCUFTHeight, TreeCalculations.CalcCUFTDefect, TreeCalculations.CalcCUFTTopDOB, TreeCalculations.CalcCUFTTopDIB, TreeCalculations.CalcBDFTHeight, TreeCalculations.CalcBDFTDefect, TreeCalculations.CalcBDFTTopDOB, TreeCalculations.CalcBDFTTopDIB, TreeCalculations.CalcCuFtTotalVol, TreeCalculations.CalcBDFTGrossVol, TreeCalculations.CalcBDFTNetVol, TreeCalculations.CalcCUFTGrossVol, TreeCalculations.CalcCUFTNetMerchVol, TreeCalculations.CalcMerchCordwoodVol, TreeCalculations.CalcCUFTGrossSecondMerchVol, TreeCalculations.CalcCUFTNetSecondMerchVol, TreeCalculations.CalcSecondCordwoodVol, TreeCalculations.CalcGrossInterNatQtrBDFTVol, TreeCalculations.CalcNetInterNatQtrBDFTVol, TreeCalculations.CalcGrossSecondBDFTVol, TreeCalculations.CalcNetSecondBDFTVol, TreeCalculations.CalcStumpVol, TreeCalculations.CalcTipVol, TreeCalculations.CalcFormClass, TreeCalculations.CalcTreeSDI, TreeCalculations.CalcGrnBioAboveGroundTotLB, TreeCalculations.CalcGrnBioMerchStemWoodLB, TreeCalculations.CalcGrnBioMerchStemBarkLB, TreeCalculations.CalcGrnBioFoliageLB, TreeCalculations.CalcGrnBioRootsLB, TreeCalculations.CalcGrnBioBranchesLB, TreeCalculations.CalcGrnBioCrownLB, TreeCalculations.CalcGrnBioMerchStemWoodBarkLB, TreeCalculations.NormDBH, TreeCalculations.NormBA, TreeCalculations.NormTotalHeight, TreeCalculations.NormCUFTHeight, TreeCalculations.NormCUFTDefect, TreeCalculations.NormCUFTTopDOB, TreeCalculations.NormCUFTGrossVol, TreeCalculations.NormBDFTHeight, TreeCalculations.NormBDFTDefect, TreeCalculations.NormBDFTTopDOB, TreeCalculations.NormBDFTGrossVol, TreeCalculations.NormFormClass, TreeCalculations.NormTreeSDI, TreeMeasurements.MeasurementID, TreeMeasurements.TreeMeasKey, TreeMeasurements.MinorPlot, TreeMeasurements.TreeHistory, TreeMeasurements.IDBH, TreeMeasurements.TotalHeight, TreeMeasurements.TreeAge, TreeMeasurements.CrownRatio, TreeMeasurements.CUFTDefect, TreeMeasurements.BDFTDefect, TreeMeasurements.CUFTMerchHeight, TreeMeasurements.BDFTMerchHeight, TreeMeasurements.CUFTMerchTopDOB, TreeMeasurements.BDFTMerchTopDOB, TreeMeasurements.SIAge, TreeMeasurements.SISpecies, TreeMeasurements.SITotalHeight, TreeMeasurements.Problem1, TreeMeasurements.Severity1, TreeMeasurements.Problem2, TreeMeasurements.Severity2, TreeMeasurements.Problem3, TreeMeasurements.Severity3, TreeMeasurements.DMUML, TreeMeasurements.DMR, TreeMeasurements.TreeRemarks, TreeCustomMeasurements.SnagStructureClass
FROM ((Species RIGHT JOIN Trees ON Species.SpeciesCode = Trees.SpeciesCode) INNER JOIN (TreeMeasurements LEFT JOIN TreeCustomMeasurements ON TreeMeasurements.MeasurementID = TreeCustomMeasurements.MeasurementID) ON Trees.TreeID = TreeMeasurements.TreeID) LEFT JOIN TreeCalculations ON TreeMeasurements.MeasurementID = TreeCalculations.CalculationID
WHERE (((Trees.PlotKey)=[PlotKey]) AND ((Trees.IsDeleted)=False))
ORDER BY Trees.TreeNumber, TreeMeasurements.PeriodNumber;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetRegen',
'PARAMETERS RegenID Guid;
SELECT RegenMeasurements.MeasurementID, RegenMeasurements.PlotID, RegenMeasurements.PlotKey, RegenMeasurements.ProjectPeriodID, RegenMeasurements.PlotNumber, RegenMeasurements.SpeciesCode, Species.SpeciesName, RegenMeasurements.Created, RegenMeasurements.Updated, RegenMeasurements.UpdUser
FROM RegenMeasurements LEFT JOIN Species ON RegenMeasurements.SpeciesCode = Species.SpeciesCode
WHERE (((RegenMeasurements.MeasurementID)=[RegenID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_GetRegenMeasurements',
'PARAMETERS RegenID Guid;
SELECT RegenMeasurements.MeasurementID, RegenMeasurements.RegenMeasKey, RegenMeasurements.MinorPlot, RegenMeasurements.SpeciesCode, RegenMeasurements.IDBH, RegenMeasurements.StemCount, RegenMeasurements.Remarks, RegenCustomMeasurements.CropCount
FROM RegenMeasurements LEFT JOIN RegenCustomMeasurements ON RegenMeasurements.MeasurementID = RegenCustomMeasurements.MeasurementID
WHERE (((RegenMeasurements.MeasurementID)=[RegenID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_GetRegenCalculations',
'PARAMETERS RegenID Guid;
SELECT RegenCalculations.PerAcreExpansion, RegenCalculations.CalcDBH, RegenCalculations.CalcBA, RegenCalculations.CalcRegenSDI
FROM RegenCalculations
WHERE (((RegenCalculations.CalculationID)=[RegenID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_AddRegenMeasurement',
'PARAMETERS RegenMeasurementID Guid, RegenMeasKey Text ( 255 ), PlotID Guid, PlotKey Text ( 255 ), PeriodID Guid, PlotNumber Long, SpeciesCode Short, CreatedDate DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
INSERT INTO RegenMeasurements ( MeasurementID, RegenMeasKey, PlotID, PlotKey, ProjectPeriodID, PlotNumber, SpeciesCode, Created, Updated, UpdUser, RetrievalID )
SELECT [RegenMeasurementID] AS Expr1, [RegenMeasKey] AS Expr2, [PlotID] AS Expr3, [PlotKey] AS Expr4, [PeriodID] AS Expr5, [PlotNumber] AS Expr6, [SpeciesCode] AS Expr7, [CreatedDate] AS Expr8, [UpdatedDate] AS Expr9, [UpdUser] AS Expr10, [RetrievalID] AS Expr11;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_AddRegenCustomMeasurement',
'PARAMETERS RegenMeasurementID Guid, RegenMeasKey Text ( 255 );
INSERT INTO RegenCustomMeasurements ( MeasurementID, RegenMeasKey )
SELECT [RegenMeasurementID] AS Expr1, [RegenMeasKey] AS Expr2;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_UpdateRegenMeasurement',
'PARAMETERS RegenMeasurementID Guid, RegenMeasKey Text ( 255 ), PlotID Guid, PlotKey Text ( 255 ), PeriodID Guid, PlotNumber Long, MinorPlot Short, SpeciesCode Short, IDBH Short, StemCount Long, Remarks Text ( 255 ), CropCount Short, CreatedDate DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE RegenMeasurements INNER JOIN RegenCustomMeasurements ON RegenMeasurements.MeasurementID = RegenCustomMeasurements.MeasurementID SET RegenMeasurements.RegenMeasKey = [RegenMeasKey], RegenMeasurements.PlotID = [PlotID], RegenMeasurements.PlotKey = [PlotKey], RegenMeasurements.ProjectPeriodID = [PeriodID], RegenMeasurements.PlotNumber = [PlotNumber], RegenMeasurements.MinorPlot = [MinorPlot], RegenMeasurements.SpeciesCode = [SpeciesCode], RegenMeasurements.IDBH = [IDBH], RegenMeasurements.StemCount = [StemCount], RegenMeasurements.Remarks = [Remarks], RegenMeasurements.Created = [CreatedDate], RegenMeasurements.Updated = [UpdatedDate], RegenMeasurements.UpdUser = [UpdUser], RegenMeasurements.RetrievalID = [RetrievalID], RegenCustomMeasurements.RegenMeasKey = [RegenMeasKey], RegenCustomMeasurements.CropCount = [CropCount]
WHERE (((RegenMeasurements.MeasurementID)=[RegenMeasurementID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('VALSAVIK_UpdateRegenCalculation',
'PARAMETERS RegenMeasurementID Guid, PerAcreExpansion Single, CalcDBH Single, CalcBA Single, CalcRegenSDI Single, CreatedDate DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE RegenCalculations SET RegenCalculations.PerAcreExpansion = [PerAcreExpansion], RegenCalculations.CalcDBH = [CalcDBH], RegenCalculations.CalcBA = [CalcBA], RegenCalculations.CalcRegenSDI = [CalcRegenSDI], RegenCalculations.Created = [CreatedDate], RegenCalculations.Updated = [UpdatedDate], RegenCalculations.UpdUser = [UpdUser], RegenCalculations.RetrievalID = [RetrievalID]
WHERE (((RegenCalculations.CalculationID)=[RegenMeasurementID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('_prjVALSAVIK_GetProcessRegenList',
'PARAMETERS PlotKey Text ( 255 );
SELECT RegenCalculations.PerAcreExpansion, RegenCalculations.CalcDBH, RegenCalculations.CalcBA, RegenCalculations.CalcRegenSDI, RegenMeasurements.MeasurementID, RegenMeasurements.RegenMeasKey, RegenMeasurements.PlotID, RegenMeasurements.ProjectPeriodID, RegenMeasurements.PlotNumber, RegenMeasurements.MinorPlot, RegenMeasurements.SpeciesCode, RegenMeasurements.IDBH, RegenMeasurements.StemCount, RegenMeasurements.Remarks, RegenCustomMeasurements.CropCount, Species.SpeciesName, RegenMeasurements.Created, RegenMeasurements.Updated, RegenMeasurements.UpdUser
FROM ((RegenMeasurements LEFT JOIN RegenCustomMeasurements ON RegenMeasurements.MeasurementID = RegenCustomMeasurements.MeasurementID) LEFT JOIN RegenCalculations ON RegenMeasurements.MeasurementID = RegenCalculations.CalculationID) LEFT JOIN Species ON RegenMeasurements.SpeciesCode = Species.SpeciesCode
WHERE (((RegenMeasurements.PlotKey)=[PlotKey]))
ORDER BY RegenMeasurements.RegenMeasKey;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_GetProjectAnalysisRuns',
'PARAMETERS ProjectID Guid;
SELECT AnalysisRuns.RunID, AnalysisRuns.ProjectID, AnalysisRuns.Title, AnalysisRuns.Description
FROM AnalysisRuns
WHERE (((AnalysisRuns.ProjectID)=[ProjectID]))
ORDER BY AnalysisRuns.Title;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_GetAnalysisRun',
'PARAMETERS RunID Guid;
SELECT AnalysisRuns.RunID, AnalysisRuns.ProjectID, AnalysisRuns.Title, AnalysisRuns.Description, AnalysisRuns.SelectedMeasurementYear, AnalysisRuns.VolumeKey, AnalysisRuns.VolumeSelection, AnalysisRuns.ReportOption, AnalysisRuns.MeasurementUnit, AnalysisRuns.PlotSelectionBasis, AnalysisRuns.PlotList, AnalysisRuns.SeedlingMaxDBH, AnalysisRuns.SaplingMaxDBH, AnalysisRuns.PoletimberMaxDBH, AnalysisRuns.SmallSawMaxDBH, AnalysisRuns.LargeSawMaxDBH, AnalysisRuns.FootNote1, AnalysisRuns.FootNote2, AnalysisRuns.Created, AnalysisRuns.Updated, AnalysisRuns.UpdUser, AnalysisRuns.RetrievalID
FROM AnalysisRuns
WHERE (((AnalysisRuns.RunID)=[RunID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_AddAnalysisRun',
'PARAMETERS RunID Guid, ProjectID Guid, Title Text ( 255 ), Description Text ( 255 ), SelectedMeasurementYear Long, VolumeKey Short, VolumeSelection Short, ReportOption Long, MeasurementUnit Short, PlotSelectionBasis Short, PlotList Memo, SeedlingMaxDBH Short, SaplingMaxDBH Short, PoletimberMaxDBH Short, SmallSawMaxDBH Short, LargeSawMaxDBH Short, FootNote1 Text ( 255 ), FootNote2 Text ( 255 ), Created DateTime, Updated DateTime, UpdUser Text ( 255 ), RetrievalID Long;
INSERT INTO AnalysisRuns ( RunID, ProjectID, Title, Description, SelectedMeasurementYear, VolumeKey, VolumeSelection, ReportOption, MeasurementUnit, PlotSelectionBasis, PlotList, SeedlingMaxDBH, SaplingMaxDBH, PoletimberMaxDBH, SmallSawMaxDBH, LargeSawMaxDBH, FootNote1, FootNote2, Created, Updated, UpdUser, RetrievalID )
SELECT [RunID] AS Expr1, [ProjectID] AS Expr2, [Title] AS Expr3, [Description] AS Expr4, [SelectedMeasurementYear] AS Expr5, [VolumeKey] AS Expr6, [VolumeSelection] AS Expr7, [ReportOption] AS Expr8, [MeasurementUnit] AS Expr9, [PlotSelectionBasis] AS Expr10, [PlotList] AS Expr11, [SeedlingMaxDBH] AS Expr12, [SaplingMaxDBH] AS Expr13, [PoletimberMaxDBH] AS Expr14, [SmallSawMaxDBH] AS Expr15, [LargeSawMaxDBH] AS Expr16, [FootNote1] AS Expr17, [FootNote2] AS Expr18, [Created] AS Expr19, [Updated] AS Expr20, [UpdUser] AS Expr21, [RetrievalID] AS Expr22;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_UpdateAnalysisRun',
'PARAMETERS RunID Guid, ProjectID Guid, Title Text ( 255 ), Description Text ( 255 ), SelectedMeasurementYear Long, VolumeKey Short, VolumeSelection Short, ReportOption Long, MeasurementUnit Short, PlotSelectionBasis Short, PlotList Memo, SeedlingMaxDBH Short, SaplingMaxDBH Short, PoletimberMaxDBH Short, SmallSawMaxDBH Short, LargeSawMaxDBH Short, FootNote1 Text ( 255 ), FootNote2 Text ( 255 ), Created DateTime, Updated DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE AnalysisRuns SET AnalysisRuns.ProjectID = [ProjectID], AnalysisRuns.Title = [Title], AnalysisRuns.Description = [Description], AnalysisRuns.SelectedMeasurementYear = [SelectedMeasurementYear], AnalysisRuns.VolumeKey = [VolumeKey], AnalysisRuns.VolumeSelection = [VolumeSelection], AnalysisRuns.ReportOption = [ReportOption], AnalysisRuns.MeasurementUnit = [MeasurementUnit], AnalysisRuns.PlotSelectionBasis = [PlotSelectionBasis], AnalysisRuns.PlotList = [PlotList], AnalysisRuns.SeedlingMaxDBH = [SeedlingMaxDBH], AnalysisRuns.SaplingMaxDBH = [SaplingMaxDBH], AnalysisRuns.PoletimberMaxDBH = [PoletimberMaxDBH], AnalysisRuns.SmallSawMaxDBH = [SmallSawMaxDBH], AnalysisRuns.LargeSawMaxDBH = [LargeSawMaxDBH], AnalysisRuns.FootNote1 = [FootNote1], AnalysisRuns.FootNote2 = [FootNote2], AnalysisRuns.Created = [Created], AnalysisRuns.Updated = [Updated], AnalysisRuns.UpdUser = [UpdUser], AnalysisRuns.RetrievalID = [RetrievalID]
WHERE (((AnalysisRuns.RunID)=[RunID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_DeleteAnalysisRun',
'PARAMETERS RunID Guid;
DELETE AnalysisRuns.RunID
FROM AnalysisRuns
WHERE (((AnalysisRuns.RunID)=[RunID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_AnalysisRunExists',
'PARAMETERS RunID Guid;
SELECT Count(AnalysisRuns.RunID) AS RunCount
FROM AnalysisRuns
WHERE (((AnalysisRuns.RunID)=[RunID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_GetAnalysisRunSpecifications',
'PARAMETERS RunID Guid;
SELECT AnalysisRunSpecifications.SpecificationID, AnalysisRunSpecifications.RunID, AnalysisRunSpecifications.ProjectPeriodID, AnalysisRunSpecifications.ColumnID, AnalysisRunSpecifications.ComparisonTypeID, AnalysisRunSpecifications.ValueSet, CLng(Year([PlannedStartDate])) AS PeriodYear
FROM AnalysisRunSpecifications LEFT JOIN ProjectMeasurementPeriods ON AnalysisRunSpecifications.ProjectPeriodID = ProjectMeasurementPeriods.ProjectPeriodID
WHERE (((AnalysisRunSpecifications.RunID)=[RunID]))
ORDER BY AnalysisRunSpecifications.SpecificationNumber, AnalysisRunSpecifications.Created;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_AddAnalysisRunSpecification',
'PARAMETERS SpecificationID Guid, RunID Guid, ProjectPeriodID Guid, ColumnID Guid, ComparisonTypeID Long, SpecificationNumber Long, ValueSet Text ( 255 ), Created DateTime, Updated DateTime, UpdUser Text ( 255 ), RetrievalID Long;
INSERT INTO AnalysisRunSpecifications ( SpecificationID, RunID, ProjectPeriodID, ColumnID, ComparisonTypeID, SpecificationNumber, ValueSet, Created, Updated, UpdUser, RetrievalID )
SELECT [SpecificationID] AS Expr1, [RunID] AS Expr2, [ProjectPeriodID] AS Expr3, [ColumnID] AS Expr4, [ComparisonTypeID] AS Expr5, [SpecificationNumber] AS Expr6, [ValueSet] AS Expr7, [Created] AS Expr8, [Updated] AS Expr9, [UpdUser] AS Expr10, [RetrievalID] AS Expr11;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_UpdateAnalysisRunSpecification',
'PARAMETERS SpecificationID Guid, RunID Guid, ProjectPeriodID Guid, ColumnID Guid, ComparisonTypeID Long, SpecificationNumber Long, ValueSet Text ( 255 ), Created DateTime, Updated DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE AnalysisRunSpecifications SET AnalysisRunSpecifications.RunID = [RunID], AnalysisRunSpecifications.ProjectPeriodID = [ProjectPeriodID], AnalysisRunSpecifications.ColumnID = [ColumnID], AnalysisRunSpecifications.ComparisonTypeID = [ComparisonTypeID], AnalysisRunSpecifications.SpecificationNumber = [SpecificationNumber], AnalysisRunSpecifications.ValueSet = [ValueSet], AnalysisRunSpecifications.Created = [Created], AnalysisRunSpecifications.Updated = [Updated], AnalysisRunSpecifications.UpdUser = [UpdUser], AnalysisRunSpecifications.RetrievalID = [RetrievalID]
WHERE (((AnalysisRunSpecifications.SpecificationID)=[SpecificationID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_DeleteAnalysisRunSpecification',
'PARAMETERS SpecificationID Guid;
DELETE AnalysisRunSpecifications.SpecificationID
FROM AnalysisRunSpecifications
WHERE (((AnalysisRunSpecifications.SpecificationID)=[SpecificationID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_GetAnalysisProject',
'PARAMETERS ProjectID Guid;
SELECT AnalysisProjects.ProjectID, AnalysisProjects.Description, AnalysisProjects.TUNSize, AnalysisProjects.TUNFileName, AnalysisProjects.REFFileName, AnalysisProjects.CFIDataPathName, AnalysisProjects.ProjectPathName, AnalysisProjects.Created, AnalysisProjects.Updated, AnalysisProjects.UpdUser, AnalysisProjects.RetrievalID
FROM AnalysisProjects
WHERE (((AnalysisProjects.ProjectID)=[ProjectID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_AddAnalysisProject',
'PARAMETERS ProjectID Guid, TUNSize Long, TUNFileName Text ( 255 ), REFFileName Text ( 255 ), CFIDataPathName Text ( 255 ), ProjectPathName Text ( 255 ), CreatedDate DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
INSERT INTO AnalysisProjects ( ProjectID, TUNSize, TUNFileName, REFFileName, CFIDataPathName, ProjectPathName, Created, Updated, UpdUser, RetrievalID )
SELECT [ProjectID] AS Expr1, [TUNSize] AS Expr2, [TUNFileName] AS Expr3, [REFFileName] AS Expr4, [CFIDataPathName] AS Expr5, [ProjectPathName] AS Expr6, [CreatedDate] AS Expr7, [UpdatedDate] AS Expr8, [UpdUser] AS Expr9, [RetrievalID] AS Expr10;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_UpdateAnalysisProject',
'PARAMETERS ProjectID Guid, TUNSize Long, TUNFileName Text ( 255 ), REFFileName Text ( 255 ), CFIDataPathName Text ( 255 ), ProjectPathName Text ( 255 ), CreatedDate DateTime, UpdatedDate DateTime, UpdUser Text ( 255 ), RetrievalID Long;
UPDATE AnalysisProjects SET AnalysisProjects.TUNSize = [TUNSize], AnalysisProjects.TUNFileName = [TUNFileName], AnalysisProjects.REFFileName = [REFFileName], AnalysisProjects.CFIDataPathName = [CFIDataPathName], AnalysisProjects.ProjectPathName = [ProjectPathName], AnalysisProjects.Created = [CreatedDate], AnalysisProjects.Updated = [UpdatedDate], AnalysisProjects.UpdUser = [UpdUser], AnalysisProjects.RetrievalID = [RetrievalID]
WHERE (((AnalysisProjects.ProjectID)=[ProjectID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_DeleteAnalysisProject',
'PARAMETERS ProjectID Guid;
DELETE AnalysisProjects.ProjectID
FROM AnalysisProjects
WHERE (((AnalysisProjects.ProjectID)=[ProjectID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_AnalysisProjectExists',
'PARAMETERS ProjectID Guid;
SELECT Count(AnalysisProjects.ProjectID) AS ProjectCount
FROM AnalysisProjects
WHERE (((AnalysisProjects.ProjectID)=[ProjectID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_GetAnalysisProjectGenerators',
'PARAMETERS ProjectID Guid;
SELECT AnalysisProjectGenerators.ID, AnalysisProjectGenerators.ProjectID, AnalysisProjectGenerators.FileName
FROM AnalysisProjectGenerators
WHERE (((AnalysisProjectGenerators.ProjectID)=[ProjectID]))
ORDER BY AnalysisProjectGenerators.FileName;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_AddAnalysisProjectGenerator',
'PARAMETERS [ID] Guid, ProjectID Guid, FileName Text ( 255 );
INSERT INTO AnalysisProjectGenerators ( ID, ProjectID, FileName )
SELECT [ID] AS Expr1, [ProjectID] AS Expr2, [FileName] AS Expr3;');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_UpdateAnalysisProjectGenerator',
'PARAMETERS [ID] Guid, ProjectID Guid, FileName Text ( 255 );
UPDATE AnalysisProjectGenerators SET AnalysisProjectGenerators.ProjectID = [ProjectID], AnalysisProjectGenerators.FileName = [FileName]
WHERE (((AnalysisProjectGenerators.ID)=[ID]));');

INSERT INTO SavedQueries (Name, SQL) VALUES ('PRESUP_DeleteAnalysisProjectGenerator',
'PARAMETERS [ID] Guid;
DELETE AnalysisProjectGenerators.ID
FROM AnalysisProjectGenerators
WHERE (((AnalysisProjectGenerators.ID)=[ID]));');

-- Inventory reports and field data recorder (FDR): report layout (ReportColumns: the columns of each
-- report section and line group with their listing and tally formats, and the ReportLinesPerPage
-- row; ReportHeaders: the column header lines), the FDR file layout (CFIFielderColumns: one row per
-- field of each record type, in file order) and which codes the recorder shows.
CREATE TABLE ReportColumns (
    ReportSection TEXT(50) COLLATE NOCASE,
    ReportGroup SHORT,
    ReportIndex SHORT,
    ColumnID GUID,
    FieldFormat TEXT(255),
    TallyFormat TEXT(255));

CREATE TABLE ReportHeaders (
    ReportSection TEXT(50) COLLATE NOCASE,
    ReportGroup SHORT,
    LineNumber SHORT,
    Header TEXT(255));

CREATE TABLE CFIFielderColumns (
    RecordType SHORT,
    DataOrder SHORT,
    ColumnID GUID,
    DataLabel TEXT(8),
    DataType SHORT,
    DataLock SHORT,
    ShowPastData BIT NOT NULL DEFAULT 0);

ALTER TABLE AppColumnCodes ADD COLUMN ShowInFDR BIT NOT NULL DEFAULT 0;

-- Processing: reference tables the processing steps read (per-acre expansions, species regressions
-- and their selection criteria, site index tables, volume coefficients and national volume library
-- parameters), the plot summaries they update, fuels transects, and the FVS initialization data,
-- crosswalk, damage codes and tree table of the FVS export.
CREATE TABLE PerAcreExpansions (
    MinorPlot SHORT PRIMARY KEY,
    PerAcreExpansion SINGLE,
    Description TEXT(255) COLLATE NOCASE);

-- DataItem: TotalHeight, FormClass or HarvDiaGrowth; EqnDescription names the equation.
CREATE TABLE SpeciesRegressions (
    RegressionID GUID PRIMARY KEY,
    ProjectID GUID,
    SpeciesCode SHORT,
    DataItem TEXT(255) COLLATE NOCASE,
    EqnDescription TEXT(255) COLLATE NOCASE,
    CoefficientA DOUBLE,
    CoefficientB DOUBLE,
    CoefficientC DOUBLE,
    CoefficientD DOUBLE,
    DefaultValue SINGLE);

-- Criteria a tree must meet for a regression to apply, ANDed in RecordNumber order; ColumnID names
-- the application column compared (EQ, NE, GT, LT, GE, LE, InList, NotInList).
CREATE TABLE SpeciesRegressionCriteria (
    RegressionID GUID,
    SpeciesCode SHORT,
    DataItem TEXT(255) COLLATE NOCASE,
    RecordNumber SHORT,
    ColumnID GUID,
    CheckPeriodNumber SHORT,
    CheckComparator TEXT(255) COLLATE NOCASE,
    CheckValueList TEXT(255) COLLATE NOCASE);

CREATE TABLE SiteIndexAlexander (
    AgeClass SHORT,
    HeightRow SHORT,
    Height SINGLE,
    SiteIndex SHORT);

CREATE TABLE SiteIndexMeyer (
    AgeClass SHORT PRIMARY KEY,
    AACoef DOUBLE,
    BBCoef DOUBLE,
    CCCoef DOUBLE,
    DDCoef DOUBLE);

CREATE TABLE SiteIndexNC128 (
    SpeciesCode SHORT PRIMARY KEY,
    RegressionCoeffA DOUBLE,
    RegressionCoeffB DOUBLE,
    RegressionCoeffC DOUBLE,
    RegressionCoeffD DOUBLE,
    RegressionCoeffE DOUBLE);

-- Volume coefficients of the NC250 and CompVol equations.
CREATE TABLE VolumeNC250 (
    SpeciesCode SHORT PRIMARY KEY,
    Stone1 DOUBLE,
    Stone2 DOUBLE,
    Int2Scrib1 DOUBLE,
    Int2Scrib2 DOUBLE,
    Int2Scrib3 DOUBLE,
    Int2Scrib4 DOUBLE);

CREATE TABLE VolumeHannBareCoefficients (
    Species_Code SHORT,
    Forest TEXT(255) COLLATE NOCASE,
    dVTCoef1 DOUBLE,
    dVTCoef2 DOUBLE,
    dVUCoef1 DOUBLE,
    dVUCoef2 DOUBLE,
    dVUCoef3 DOUBLE,
    dVUDBHn DOUBLE,
    dRIC01 DOUBLE,
    dRIC02 DOUBLE,
    dRIC03 DOUBLE,
    dRIC04 DOUBLE,
    dRSI01 DOUBLE,
    dRSI02 DOUBLE,
    dRSI03 DOUBLE,
    dRSI04 DOUBLE);

-- Inputs of the national volume library per species (the NatVolEq volume equation).
CREATE TABLE SpeciesNationalVolumeParms (
    SpeciesCode SHORT PRIMARY KEY,
    ParmDescription TEXT(255) COLLATE NOCASE,
    Region SHORT,
    Forest TEXT(2) COLLATE NOCASE,
    VolumeEquation TEXT(10) COLLATE NOCASE,
    MerchDBHPrimary SINGLE,
    MerchDBHSecondary SINGLE,
    HeightMinTopDOBPrimary SINGLE,
    HeightMinTopDOBSecondary SINGLE,
    HeightType TEXT(1) COLLATE NOCASE,
    UpperStemHeight1 SINGLE,
    UpperStemHeight2 SINGLE,
    UpperStemDiameter1 SINGLE,
    UpperStemDiameter2 SINGLE,
    ReferenceHeight SHORT,
    FlewellingAVGZ1 SINGLE,
    FlewellingAVGZ2 SINGLE,
    GirardFormClass SHORT,
    DBTDBH SINGLE,
    DBTRatio SINGLE,
    ContractSpecies TEXT(4) COLLATE NOCASE,
    HeightFirstLiveLimb SHORT,
    MerchTopPrimary SINGLE,
    MerchTopSecondary SINGLE,
    StumpHeight SINGLE,
    TotalCUFTVolumeFlag SHORT,
    BoardFootVolumeFlag SHORT,
    MerchCUFTVolumeFlag SHORT,
    CordwoodVolumeFlag SHORT,
    MerchCUFTSecondaryFlag SHORT,
    CordwoodSecondaryFlag SHORT,
    SecondaryProductFlag SHORT,
    PROD TEXT(2) COLLATE NOCASE,
    LiveFlag TEXT(1) COLLATE NOCASE,
    BasalAreaAcre SHORT,
    SiteIndex SHORT,
    CruiseType TEXT(1) COLLATE NOCASE,
    MerchantabilityRulesCorrectionFactor TEXT(1) COLLATE NOCASE,
    MerchantabilityRulesEvenOdd SHORT,
    MerchantabilityRulesOptionalVariable SHORT,
    MerchantabilityRulesMaximumLength SINGLE,
    MerchantabilityRulesMinimumLengthCuFt SINGLE,
    MerchantabilityRulesMerchantableLengthCuFt SINGLE,
    MerchantabilityRulesMinimumLengthBdFt SINGLE,
    MerchantabilityRulesMerchantableLengthBdFt SINGLE,
    MerchantabilityRulesMinimumTopDiaInsideBarkPrimary SINGLE,
    MerchantabilityRulesMinimumTopDiaInsideBarkSecondary SINGLE,
    MerchantabilityRulesStumpHeight SINGLE,
    MerchantabilityRulesTrimAllowance SINGLE,
    MerchantabilityRulesBarkThicknessRatio SINGLE,
    MerchantabilityRulesMinimumLengthReqForTopwood SINGLE,
    MerchantabilityRulesDoubleBarkThicknessBreastHeight SINGLE,
    MerchantabilityRulesMinimumDBHtoCalcBoardFoot SINGLE);

-- One row per plot measurement and volume key (0 all live, 1 timber, 2 woodland, 3 harvest,
-- 4 mortality); the plot summary step updates them.
CREATE TABLE PlotSummaries (
    PlotMeasKey TEXT(255) COLLATE NOCASE,
    VolumeKey SHORT,
    TreesPerAcre SINGLE,
    QMD SINGLE,
    BasalAreaAcre SINGLE,
    ReinekeSDI SINGLE,
    SummationSDI SINGLE,
    CUFTVolume SINGLE,
    CUFTSawtimber SINGLE,
    BDFTVolume SINGLE,
    CUFTGrowth SINGLE,
    BDFTGrowth SINGLE,
    TimbSeedAcre SHORT,
    TimbSap2Acre SHORT,
    TimbSap4Acre SHORT,
    WoodSeedAcre SHORT,
    WoodSap2Acre SHORT,
    WoodSap4Acre SHORT,
    Updated DATETIME,
    UpdUser TEXT(255) COLLATE NOCASE,
    RetrievalID LONG,
    PRIMARY KEY (PlotMeasKey, VolumeKey));

CREATE TABLE FuelsTransects (
    FuelTransectID GUID PRIMARY KEY,
    PlotID GUID,
    PlotNumber LONG,
    TransectNumber SHORT,
    DirectionToTransect SHORT,
    DistanceToTransect SINGLE,
    DirectionOfTransect SHORT,
    TransectSlope SHORT,
    [1HRTranLen] SINGLE,
    [10HRTranLen] SINGLE,
    [100HRTranLen] SINGLE,
    [1000HRTranLen] SINGLE,
    DuffDepth1 SINGLE,
    DuffDepth2 SINGLE,
    LitterHeight1 SINGLE,
    LitterHeight2 SINGLE,
    LitterHeight3 SINGLE,
    FuelDepth1 SINGLE,
    FuelDepth2 SINGLE,
    FuelDepth3 SINGLE,
    BrushPctCover SINGLE,
    BrushSpecies1 TEXT(255) COLLATE NOCASE,
    BrushHeight1 SINGLE,
    BrushSpecies2 TEXT(255) COLLATE NOCASE,
    BrushHeight2 SINGLE,
    BrushSpecies3 TEXT(255) COLLATE NOCASE,
    BrushHeight3 SINGLE,
    BrushSpecies4 TEXT(255) COLLATE NOCASE,
    BrushHeight4 SINGLE,
    BrushSpecies5 TEXT(255) COLLATE NOCASE,
    BrushHeight5 SINGLE,
    GrassPctCover SINGLE,
    GrassSpecies1 TEXT(255) COLLATE NOCASE,
    GrassHeight1 SINGLE,
    GrassSpecies2 TEXT(255) COLLATE NOCASE,
    GrassHeight2 SINGLE,
    GrassSpecies3 TEXT(255) COLLATE NOCASE,
    GrassHeight3 SINGLE,
    GrassSpecies4 TEXT(255) COLLATE NOCASE,
    GrassHeight4 SINGLE,
    GrassSpecies5 TEXT(255) COLLATE NOCASE,
    GrassHeight5 SINGLE,
    Fuels1HourTally SHORT,
    Fuels10HourTally SHORT,
    Fuels100HourTally SHORT,
    TransectTotalTonsAcre SINGLE,
    TransectTons1Hour SINGLE,
    TransectTons10Hour SINGLE,
    TransectTons100Hour SINGLE,
    TransectTons1000SHour SINGLE,
    TransectTons1000RHour SINGLE,
    TransectAverageLitterDepth SINGLE,
    TransectAverageDuffDepth SINGLE);

CREATE TABLE FuelsTransect1000HrPieces (
    FuelPieceID GUID PRIMARY KEY,
    FuelTransectID GUID,
    TallyNumber SHORT,
    SpeciesCode SHORT,
    FuelsSoundness TEXT(1) COLLATE NOCASE,
    Diameter SINGLE,
    Tons SINGLE);

-- FVS export: FVSTableName FVS_StandInit, FVS_TreeInit or Groups; FieldNumber orders the FVS
-- columns; a row takes its value from the application column ColumnID, else FVSValue.
CREATE TABLE FVSInitializationData (
    FieldNumber SHORT,
    FVSTableName TEXT(255) COLLATE NOCASE,
    FVSFieldName TEXT(255) COLLATE NOCASE,
    FVSFieldDataType TEXT(255) COLLATE NOCASE,
    FVSValue TEXT(255) COLLATE NOCASE,
    ColumnID GUID,
    MeasurementNumber SHORT,
    FVSLookupTable TEXT(255) COLLATE NOCASE);

CREATE TABLE FVSCrossWalk (
    FVSVariable TEXT(255) COLLATE NOCASE,
    FVSCode TEXT(255) COLLATE NOCASE,
    FVSLabel TEXT(255) COLLATE NOCASE,
    CFIVariable TEXT(255) COLLATE NOCASE,
    CFICode TEXT(255) COLLATE NOCASE);

CREATE TABLE FVSDamageCodes (
    FVSDamageLabel TEXT(255) COLLATE NOCASE,
    FVSDamageCode TEXT(255) COLLATE NOCASE,
    CFICode TEXT(255) COLLATE NOCASE);

CREATE TABLE FVS_TreeInit (
    Stand_ID TEXT(255) COLLATE NOCASE,
    StandPlot_ID TEXT(255) COLLATE NOCASE,
    Plot_ID LONG,
    Tree_ID LONG,
    Tree_Count DOUBLE,
    History LONG,
    Species TEXT(255) COLLATE NOCASE,
    DBH DOUBLE,
    DG DOUBLE,
    Ht DOUBLE,
    HTG DOUBLE,
    HtTopK DOUBLE,
    CrRatio LONG,
    Damage1 LONG,
    Severity1 LONG,
    Damage2 LONG,
    Severity2 LONG,
    Damage3 LONG,
    Severity3 LONG,
    TreeValue LONG,
    Prescription LONG,
    Age LONG,
    Slope LONG,
    Aspect LONG,
    PV_Code TEXT(255) COLLATE NOCASE,
    TopoCode LONG,
    SitePrep LONG);

-- The site index step reads the plot's site tree (species, age, total height) from the plot
-- measurements: three columns after the others, and the plot measurement queries with them.
ALTER TABLE PlotMeasurements ADD COLUMN SISpecies SHORT;
ALTER TABLE PlotMeasurements ADD COLUMN SIAge SHORT;
ALTER TABLE PlotMeasurements ADD COLUMN SITotalHeight SHORT;
UPDATE SavedQueries SET SQL = REPLACE(SQL, 'PlotMeasurements.PlotRemarks, PlotCustomMeasurements.CanopyClosure', 'PlotMeasurements.PlotRemarks, PlotMeasurements.SISpecies, PlotMeasurements.SIAge, PlotMeasurements.SITotalHeight, PlotCustomMeasurements.CanopyClosure');
UPDATE SavedQueries SET SQL = REPLACE(REPLACE(SQL, 'PlotRemarks Text ( 255 ), CanopyClosure Short', 'PlotRemarks Text ( 255 ), SISpecies Short, SIAge Short, SITotalHeight Short, CanopyClosure Short'), 'PlotMeasurements.PlotRemarks = [PlotRemarks], ', 'PlotMeasurements.PlotRemarks = [PlotRemarks], PlotMeasurements.SISpecies = [SISpecies], PlotMeasurements.SIAge = [SIAge], PlotMeasurements.SITotalHeight = [SITotalHeight], ')
WHERE Name = '_prjVALSAVIK_UpdatePlotMeasurement';
