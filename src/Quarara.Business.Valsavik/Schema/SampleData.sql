-- Sample project: one region, agency and reservation, one CFI project with two measurement periods
-- (2004 and 2014), three plots with trees and regeneration, the species they use, the application
-- tables and columns, a few validation rules for plots, trees and regeneration, and an analysis
-- project with one run. The project tracks trees by TreeHistory.

INSERT INTO Regions (RegionID, RegionCode, RegionName, AreaName, RegionIndex, Created, Updated, UpdUser, RetrievalID) VALUES
('5A1C3E2B-7D4F-4E8A-9B6C-0D1E2F3A4B5C', 'NW', 'Northwest Region', 'Northwest', 1, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0);

INSERT INTO Agencies (AgencyID, RegionID, AgencyCode, AgencyName, Created, Updated, UpdUser, RetrievalID) VALUES
('8B2D4F6A-1C3E-4A5B-8C7D-9E0F1A2B3C4D', '5A1C3E2B-7D4F-4E8A-9B6C-0D1E2F3A4B5C', 'CRA', 'Cedar River Agency', '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0);

INSERT INTO Reservations (ReservationID, AgencyID, ReservationCode, ReservationName, ForestName, TrustReservation, ProgramCategory, ProgramType, State1, State2, State3, Created, Updated, UpdUser, RetrievalID) VALUES
('C3E5A7B9-2D4F-4B6A-8C1E-3F5A7B9C1D2E', '8B2D4F6A-1C3E-4A5B-8C7D-9E0F1A2B3C4D', 'CR', 'Cedar River Reservation', 'Cedar River Forest', 1, 'Forestry', 'CFI', 'WA', NULL, NULL, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0);

INSERT INTO Projects (ProjectID, ReservationID, ReservationCode, TypeID, Type, CycleLength, Description, InitialDate, Created, Updated, UpdUser) VALUES
('0F8FAD5B-D9CB-469F-A165-70867728950E', 'C3E5A7B9-2D4F-4B6A-8C1E-3F5A7B9C1D2E', 'CR', 1, 'CFI', 10, 'Cedar River CFI', '2004-06-01 00:00:00', '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser');

INSERT INTO ProjectMeasurementPeriods (ProjectPeriodID, ProjectID, PeriodNumber, PeriodDescription, PlannedStartDate, PlannedEndDate, ActualStartDate, ActualEndDate) VALUES
('1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', '0F8FAD5B-D9CB-469F-A165-70867728950E', 1, 'First measurement', '2004-06-01 00:00:00', '2004-09-30 00:00:00', '2004-06-07 00:00:00', '2004-09-24 00:00:00'),
('2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', '0F8FAD5B-D9CB-469F-A165-70867728950E', 2, 'Second measurement', '2014-06-01 00:00:00', '2014-09-30 00:00:00', '2014-06-09 00:00:00', '2014-09-26 00:00:00');

INSERT INTO PlotTypeCodes (PlotTypeID, Description) VALUES
(1, 'Permanent CFI plot'),
(2, 'Permanent plot, new center'),
(3, 'Temporary plot');

INSERT INTO Species (SpeciesID, SpeciesCode, SpeciesName, CoopSpeciesCode, NickName, Family, Genus, Species) VALUES
('F36CDA67-03AC-50AC-A3BB-174E6D8F464A', 202, 'Douglas-fir', '202', 'DF', 'Pinaceae', 'Pseudotsuga', 'menziesii'),
('DBA30DFC-654C-535D-9451-C500CF6CFDB9', 122, 'Ponderosa pine', '122', 'PP', 'Pinaceae', 'Pinus', 'ponderosa'),
('900C748E-BE2C-5160-B62B-A7AAC9B4DFB7', 263, 'Western hemlock', '263', 'WH', 'Pinaceae', 'Tsuga', 'heterophylla'),
('D98AB4F9-D469-550F-987D-D401CDCE2161', 242, 'Western redcedar', '242', 'RC', 'Cupressaceae', 'Thuja', 'plicata'),
('AA7CDCBA-24A8-5BBF-AD56-E99397CAA335', 351, 'Red alder', '351', 'RA', 'Betulaceae', 'Alnus', 'rubra');

INSERT INTO SpeciesMerchantabilityStandards (SpeciesCode, BIAProjectID, WoodlandKey, CFIIndex, CUFTTopDOB, BDFTTopDOB, FrequencyMinDBH, BasalAreaMinDBH, CUFTMinDBH, BDFTMinDBH, LogLength, VolumeEquation, ScaleRule, TaperCoop, TaperCoopSubregion, SiteIndexEquation, FormClassEquation, TotalHeightEquation, CUFTHeightEquation, BDFTHeightEquation) VALUES
(202, '0F8FAD5B-D9CB-469F-A165-70867728950E', 0, 1, 4.0, 6.0, 1.0, 5.0, 5.0, 9.0, 16, 'F01FW3W202', 1, 'PNW', 1, 'KING', 'GIRARD', 'FLEW', 'FLEW', 'FLEW'),
(122, '0F8FAD5B-D9CB-469F-A165-70867728950E', 0, 2, 4.0, 6.0, 1.0, 5.0, 5.0, 9.0, 16, 'F01FW3W122', 1, 'PNW', 1, 'KING', 'GIRARD', 'FLEW', 'FLEW', 'FLEW'),
(263, '0F8FAD5B-D9CB-469F-A165-70867728950E', 0, 3, 4.0, 6.0, 1.0, 5.0, 5.0, 9.0, 16, 'F01FW3W263', 1, 'PNW', 1, 'KING', 'GIRARD', 'FLEW', 'FLEW', 'FLEW'),
(242, '0F8FAD5B-D9CB-469F-A165-70867728950E', 0, 4, 4.0, 6.0, 1.0, 5.0, 5.0, 9.0, 16, 'F01FW3W242', 1, 'PNW', 1, 'KING', 'GIRARD', 'FLEW', 'FLEW', 'FLEW'),
(351, '0F8FAD5B-D9CB-469F-A165-70867728950E', 0, 5, 4.0, 6.0, 1.0, 5.0, 5.0, 9.0, 16, 'F01FW3W351', 1, 'PNW', 1, 'KING', 'GIRARD', 'FLEW', 'FLEW', 'FLEW');

INSERT INTO AppTables (ID, TableName) VALUES
(1, 'Plots'),
(2, 'PlotMeasurements'),
(3, 'PlotCustomMeasurements'),
(5, 'RegenMeasurements'),
(6, 'RegenCustomMeasurements'),
(7, 'RegenCalculations'),
(8, 'Trees'),
(9, 'TreeCalculations'),
(10, 'TreeMeasurements'),
(11, 'TreeCustomMeasurements');

-- DataTypeID: 1 whole number, 2 decimal number, 3 text, 4 date. CategoryTypeID: 1 site, 2 measurement,
-- 3 calculation.

INSERT INTO AppColumns (ID, TableID, DataTypeID, CategoryTypeID, ColumnName, Description, Active) VALUES
('5B269386-A94C-554A-A004-B23312C80038', 1, 1, 1, 'PlotTypeID', 'Plot type', 1),
('B1DE931B-6CF3-5F97-80A5-4CB74D978E15', 1, 1, 1, 'StateCode', 'State code', 1),
('65BA92B1-4678-5457-A315-E1A5B4914216', 1, 1, 1, 'CountyCode', 'County code', 1),
('F1E804CF-D5AB-524B-9F1B-748C0634D45F', 1, 1, 1, 'ManagementUnit', 'Management unit', 1),
('FEC5A2DD-C4BB-5A65-ACF0-4965A7742927', 1, 1, 1, 'Compartment', 'Compartment', 1),
('D6A3BCC7-A0A8-5D71-A948-812A55114F09', 1, 1, 1, 'Elevation', 'Elevation (feet)', 1),
('0FAC6CA3-BD0C-555F-861D-1C7891C6A4DB', 1, 1, 1, 'Aspect', 'Aspect (degrees)', 1),
('49C6592F-BBA4-5E75-8B67-1C0DB4E7CA47', 1, 1, 1, 'QuadSheet', 'Quad sheet', 1),
('23767B26-39FB-55C1-8B62-DF543A814035', 1, 1, 1, 'SlopePercent', 'Slope (percent)', 1),
('F49D9EF9-41DC-5098-A3A7-A27188E9142B', 1, 1, 1, 'SlopePosition', 'Slope position', 1),
('AD34DEBF-6502-5B0D-A7AB-AC76C044EF4D', 1, 3, 1, 'HabitatType', 'Habitat type', 1),
('9EE528EF-1E86-5A15-A5F3-8FA634CC22D3', 1, 1, 1, 'Landform', 'Landform', 1),
('1F825F90-58DC-5F75-94A7-EDFBF22BAED0', 1, 1, 1, 'SoilCode', 'Soil code', 1),
('88F8AB44-5D23-5FA5-B4A7-46B099379F02', 1, 1, 1, 'UTMNorthingCoordinate', 'UTM northing', 1),
('EF057D2E-AB3D-500D-AAD3-D1173C5E11CD', 1, 1, 1, 'UTMEastingCoordinate', 'UTM easting', 1),
('49DFE18E-A02B-54AB-A300-4AD0F24D02D1', 1, 1, 1, 'UTMZone', 'UTM zone', 1),
('12369E8B-9521-526C-9CE1-ECEEE6CE3FED', 1, 1, 1, 'PerAcreExpansion', 'Per acre expansion', 1),
('6CB8240E-6A90-5C8E-A1AE-E481388A13A7', 2, 4, 2, 'MeasurementDate', 'Measurement date', 1),
('DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', 2, 1, 2, 'PlotStatus', 'Plot status', 1),
('0EE89241-1C7D-5D4B-8130-331388705AC5', 2, 3, 2, 'Crew', 'Crew', 1),
('C605A079-58B0-55E4-8E4F-5E934A42F705', 2, 1, 2, 'LastGrowingSeason', 'Last growing season', 1),
('63F902BC-B54C-5514-83F8-24E673F2F284', 2, 1, 2, 'GMP', 'Growth measurement period', 1),
('AE9FC71E-C5A4-55A1-951E-FE5427687B24', 2, 1, 2, 'ForestClassification', 'Forest classification', 1),
('9BC3494A-9C2E-5A6C-94A5-1D89F0B0DB49', 2, 2, 2, 'StockabilityFactor', 'Stockability factor', 1),
('BFF59DC5-05B9-5D28-AE77-460A23FABB06', 2, 1, 2, 'StandAge', 'Stand age', 1),
('45531CBE-F148-58AF-BA42-19191E1C9A93', 2, 1, 3, 'CalcSiteIndex', 'Site index', 1),
('F9E0FC3D-4CD6-548B-BA7B-A6E10439C94F', 2, 3, 2, 'PlotRemarks', 'Plot remarks', 1),
('2BE8F3F2-2CC7-5DC0-8914-8595DBB35C99', 3, 1, 2, 'CanopyClosure', 'Canopy closure (percent)', 0),
('AC838699-11D9-549B-905A-E34B2B9423C1', 5, 1, 2, 'MinorPlot', 'Minor plot', 1),
('303B06C3-4F42-5CCE-B2E7-7B183A1C22CC', 5, 1, 2, 'SpeciesCode', 'Species code', 1),
('98D38D24-A30E-5903-A877-CF678C064060', 5, 1, 2, 'IDBH', 'DBH (tenths)', 1),
('60781B94-EE3A-5EBC-83FB-545C66714982', 5, 1, 2, 'StemCount', 'Stem count', 1),
('2040CDEA-7C4F-5AF6-8D22-35FF1BE9018E', 5, 3, 2, 'Remarks', 'Remarks', 1),
('C8902872-148B-54C8-BC62-7456A064F7D4', 6, 1, 2, 'CropCount', 'Crop tree count', 1),
('7A3306BD-40BB-5EF2-96C0-0E30AF847BE3', 7, 2, 3, 'PerAcreExpansion', 'Per acre expansion', 1),
('C2F57189-0251-550A-98B6-14B7FDB84B38', 7, 2, 3, 'CalcDBH', 'DBH', 1),
('996E2A14-C4B6-5225-A6C2-601D9166D888', 7, 2, 3, 'CalcBA', 'Basal area', 1),
('F82312F8-A899-5555-B503-93C948FF9C11', 7, 2, 3, 'CalcRegenSDI', 'Stand density index', 1),
('E8B0DB29-F3E8-57C7-8A20-262E9FE35676', 8, 1, 1, 'TreeNumber', 'Tree number', 1),
('6CC2FDC0-BBBF-5769-BA36-C6F5AB073646', 8, 1, 1, 'SpeciesCode', 'Species code', 1),
('4BBE094D-FEE4-5131-93E3-0B66DAB24E26', 9, 2, 3, 'PerAcreExpansion', 'Per acre expansion', 1),
('7442CF6C-5ED6-5B77-A671-246B8CFF8B83', 9, 2, 3, 'CalcDBH', 'DBH', 1),
('EF0842F6-A175-59B1-A157-4547AE08420E', 9, 2, 3, 'CalcBA', 'Basal area', 1),
('6258B8C7-22CA-5EED-BEDF-BFBC5B0E2770', 9, 2, 3, 'CalcTotalHeight', 'Total height', 1),
('B3181A5F-95BD-5240-A0B9-809DE13B12B0', 9, 2, 3, 'CalcCUFTGrossVol', 'Gross cubic volume', 1),
('A14D2BE6-FA57-511D-9119-959AA6D41BC3', 9, 2, 3, 'CalcBDFTGrossVol', 'Gross board foot volume', 1),
('B2961D4E-D183-5FEE-8127-DEC46B206C05', 10, 1, 2, 'MinorPlot', 'Minor plot', 1),
('F20BC9F8-9AED-5C59-B5F7-60506263C877', 10, 1, 2, 'TreeHistory', 'Tree history', 1),
('7D3AE8B9-F562-5401-8C8B-31726A923139', 10, 1, 2, 'IDBH', 'DBH (tenths)', 1),
('669C8811-DE4E-5FAA-824E-C43A746728A2', 10, 1, 2, 'TotalHeight', 'Total height', 1),
('8B07222C-189F-5750-983B-770D270550E3', 10, 1, 2, 'TreeAge', 'Tree age', 1),
('2E97FA15-B0C0-5E62-9C3E-0EE15A7CAD59', 10, 1, 2, 'CrownRatio', 'Crown ratio', 1),
('77ECAC49-2E10-5D36-B758-6EE451000C65', 10, 1, 2, 'CUFTDefect', 'Cubic defect', 1),
('26936CC1-FC86-539F-89CB-3DD1AE373879', 10, 1, 2, 'BDFTDefect', 'Board foot defect', 1),
('17C08985-7E61-5552-8B12-F039C2EA0FA8', 10, 1, 2, 'CUFTMerchHeight', 'Cubic merchantable height', 1),
('BFE83518-F069-53DF-975A-A19632F2E340', 10, 1, 2, 'BDFTMerchHeight', 'Board foot merchantable height', 1),
('D03356E0-7AA7-5CA5-8528-02095AC4CE9F', 10, 1, 2, 'CUFTMerchTopDOB', 'Cubic merchantable top DOB', 1),
('05538A83-51C4-570C-92D0-28EDE0506385', 10, 1, 2, 'BDFTMerchTopDOB', 'Board foot merchantable top DOB', 1),
('9253B1F8-E23C-5618-B016-13078C762746', 10, 1, 2, 'SIAge', 'Site tree age', 1),
('40E0209D-E9C8-52D4-8192-191177BF4F37', 10, 1, 2, 'SISpecies', 'Site tree species', 1),
('D348F2CA-D058-546F-B914-FB45119E1D74', 10, 1, 2, 'SITotalHeight', 'Site tree height', 1),
('331E8EE3-D8D7-5D73-947A-40F0AA93C437', 10, 1, 2, 'Problem1', 'Problem 1', 1),
('8020A083-EB70-52BB-8E86-DEDFA0784F23', 10, 1, 2, 'Severity1', 'Severity 1', 1),
('B40A9D63-643A-5E12-9154-CBC8F5F6E1D0', 10, 1, 2, 'Problem2', 'Problem 2', 1),
('564C6D66-2A8B-5F11-A666-AD7335D9A1E1', 10, 1, 2, 'Severity2', 'Severity 2', 1),
('E4701BFA-A4B5-5C30-9442-A21AAC91F45E', 10, 1, 2, 'Problem3', 'Problem 3', 1),
('CF899DA0-E68D-5EC9-AE28-CAC3F38FC939', 10, 1, 2, 'Severity3', 'Severity 3', 1),
('E8F568FF-D194-596F-AD1B-2750CD418F1E', 10, 1, 2, 'DMUML', 'Dwarf mistletoe', 0),
('9209A48A-0761-582B-BFDC-0DEA24BF5C81', 10, 1, 3, 'DMR', 'Dwarf mistletoe rating', 1),
('AFEC40DE-0AEF-575E-99D6-33A2AEB83FCC', 10, 3, 2, 'TreeRemarks', 'Tree remarks', 1),
('802C4E75-E08D-5BF9-AE72-34E7AD75A708', 11, 1, 2, 'SnagStructureClass', 'Snag structure class', 1);

INSERT INTO AppColumnCodes (ColumnID, Code, CodeLabel) VALUES
('F20BC9F8-9AED-5C59-B5F7-60506263C877', '1', 'Live'),
('F20BC9F8-9AED-5C59-B5F7-60506263C877', '2', 'Ingrowth'),
('F20BC9F8-9AED-5C59-B5F7-60506263C877', '3', 'Cut'),
('F20BC9F8-9AED-5C59-B5F7-60506263C877', '4', 'Dead'),
('F20BC9F8-9AED-5C59-B5F7-60506263C877', '5', 'Missed'),
('DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', '1', 'Forested'),
('DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', '2', 'Nonforest'),
('DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', '3', 'Inaccessible'),
('DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', '4', 'Destroyed'),
('331E8EE3-D8D7-5D73-947A-40F0AA93C437', '0', 'None'),
('331E8EE3-D8D7-5D73-947A-40F0AA93C437', '11', 'Root disease'),
('331E8EE3-D8D7-5D73-947A-40F0AA93C437', '25', 'Broken top'),
('331E8EE3-D8D7-5D73-947A-40F0AA93C437', '41', 'Dwarf mistletoe'),
('5B269386-A94C-554A-A004-B23312C80038', '1', 'Permanent CFI plot'),
('5B269386-A94C-554A-A004-B23312C80038', '2', 'Permanent plot, new center'),
('5B269386-A94C-554A-A004-B23312C80038', '3', 'Temporary plot');

INSERT INTO VALSAVIK_FieldCodes (TableName, ColumnName, Code, CodeLabel) VALUES
('TreeMeasurements', 'TreeHistory', '1', 'Live'),
('TreeMeasurements', 'TreeHistory', '2', 'Ingrowth'),
('TreeMeasurements', 'TreeHistory', '3', 'Cut'),
('TreeMeasurements', 'TreeHistory', '4', 'Dead'),
('TreeMeasurements', 'TreeHistory', '5', 'Missed'),
('PlotMeasurements', 'PlotStatus', '1', 'Forested'),
('PlotMeasurements', 'PlotStatus', '2', 'Nonforest'),
('PlotMeasurements', 'PlotStatus', '3', 'Inaccessible'),
('PlotMeasurements', 'PlotStatus', '4', 'Destroyed');

-- Validation rules (TypeID: 5 minimum, 7 range, 8 code list, 13 greater than). The tree history rule
-- holds when the DBH condition under it holds; the aspect rule is switched off.

INSERT INTO ValidationRules (ID, ProjectID, TypeID, ParentRuleID, ColumnID, ApplicablePeriods, RuleEnabled, Negate, CheckValue, ValidationNumber, ValidationSequenceNumber, ValidationDescription, CustomValidationMessage) VALUES
('B5A3B66C-1ACF-5AF6-82BE-2EDE8BAF0373', '0F8FAD5B-D9CB-469F-A165-70867728950E', 7, '00000000-0000-0000-0000-000000000000', 'DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', NULL, 1, 0, '1,4', 'P01', 1, 'Plot status is a known status', 'Check the plot status code.'),
('83EFB574-5D78-5ED1-ADBD-20673CAC347B', '0F8FAD5B-D9CB-469F-A165-70867728950E', 7, '00000000-0000-0000-0000-000000000000', '0FAC6CA3-BD0C-555F-861D-1C7891C6A4DB', NULL, 0, 0, '0,360', 'P02', 2, 'Aspect is a compass bearing', NULL),
('879A1848-6F7B-5075-9F5A-7BB484F907DD', '0F8FAD5B-D9CB-469F-A165-70867728950E', 8, '00000000-0000-0000-0000-000000000000', 'F20BC9F8-9AED-5C59-B5F7-60506263C877', '2014', 1, 0, NULL, 'T01', 3, 'Tree history code is in the code list', 'Check the tree history code.'),
('569F91EE-1EC2-506F-92EE-FAE806BA1594', '0F8FAD5B-D9CB-469F-A165-70867728950E', 13, '879A1848-6F7B-5075-9F5A-7BB484F907DD', '7D3AE8B9-F562-5401-8C8B-31726A923139', NULL, 1, 0, '0', 'T01a', 1, 'Trees with a DBH', NULL),
('B3BD790A-C347-58AF-8184-169F47E622DF', '0F8FAD5B-D9CB-469F-A165-70867728950E', 5, '00000000-0000-0000-0000-000000000000', '60781B94-EE3A-5EBC-83FB-545C66714982', NULL, 1, 0, '1', 'R01', 4, 'Regeneration has at least one stem', 'Count the stems.');

INSERT INTO Plots (PlotID, ProjectID, PlotNumber, PlotTypeID, PlotKey, StateCode, CountyCode, ManagementUnit, Compartment, QuadSheet, Elevation, Aspect, SlopePercent, SlopePosition, HabitatType, Landform, SoilCode, UTMNorthingCoordinate, UTMEastingCoordinate, UTMZone, PerAcreExpansion, Created, Updated, UpdUser, RetrievalID, IsDeleted) VALUES
('C471D7CF-EF79-582D-AF7C-7906F2034053', '0F8FAD5B-D9CB-469F-A165-70867728950E', 1, 1, 'P000001', 53, 33, 2, 11, 4711, 1240, 180, 15, 3, 'TSHE/GASH', 2, 12, 5230400, 580400, 10, 5, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0),
('9F829D5C-BD0D-517D-BFA7-70F6A7431CFA', '0F8FAD5B-D9CB-469F-A165-70867728950E', 2, 1, 'P000002', 53, 33, 2, 12, 4711, 980, 90, 8, 3, 'TSHE/GASH', 2, 12, 5230800, 580800, 10, 5, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0),
('2F6C0D27-379C-54DD-B6F0-C2D3AF28CF1A', '0F8FAD5B-D9CB-469F-A165-70867728950E', 3, 2, 'P000003', 53, 33, 2, 13, 4711, 1510, 270, 30, 3, 'TSHE/GASH', 2, 12, 5231200, 581200, 10, 5, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0);

INSERT INTO PlotMeasurements (MeasurementID, PlotMeasKey, PlotID, PlotKey, ProjectPeriodID, PeriodNumber, MeasurementDate, PlotStatus, Crew, LastGrowingSeason, GMP, ForestClassification, StockabilityFactor, StandAge, CalcSiteIndex, PlotRemarks, Created, Updated, UpdUser, RetrievalID) VALUES
('0BC91DC7-ED49-564D-9203-287503338173', 'P000001-01', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 'P000001', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, '2004-07-14 00:00:00', 1, 'AB', 2003, 10, 1, 1.0, 60, 118, 'North ridge', '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('A0C47DD7-799D-57B1-A008-02EAA8B09BD1', 'P000001-02', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 'P000001', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, '2014-07-22 00:00:00', 1, 'CD', 2013, 10, 1, 1.0, 70, 120, NULL, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('84707C64-DC7F-509C-8FBD-E7CE08046D19', 'P000002-01', '9F829D5C-BD0D-517D-BFA7-70F6A7431CFA', 'P000002', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, '2004-07-14 00:00:00', 1, 'AB', 2003, 10, 1, 0.9, 45, 105, NULL, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('D336B7AC-2842-5A51-98F3-4B0C3D2BC8EE', 'P000002-02', '9F829D5C-BD0D-517D-BFA7-70F6A7431CFA', 'P000002', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, '2014-07-22 00:00:00', 1, 'CD', 2013, 10, 1, 0.9, 55, NULL, 'Windthrow on the east edge', '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('7B568DCF-4813-5CFB-B2B4-CADE48990CC1', 'P000003-01', '2F6C0D27-379C-54DD-B6F0-C2D3AF28CF1A', 'P000003', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, '2004-07-14 00:00:00', 1, 'AB', 2003, 10, 2, 0.8, 80, 96, NULL, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('877C4EE5-CA82-5F97-876E-487D44E52221', 'P000003-02', '2F6C0D27-379C-54DD-B6F0-C2D3AF28CF1A', 'P000003', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, '2014-07-22 00:00:00', 9, 'EF', 2013, 10, 2, 0.8, 90, NULL, 'Status to be checked', '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0);

INSERT INTO PlotCustomMeasurements (MeasurementID, PlotMeasKey, CanopyClosure) VALUES
('0BC91DC7-ED49-564D-9203-287503338173', 'P000001-01', 70),
('A0C47DD7-799D-57B1-A008-02EAA8B09BD1', 'P000001-02', 75),
('84707C64-DC7F-509C-8FBD-E7CE08046D19', 'P000002-01', 60),
('D336B7AC-2842-5A51-98F3-4B0C3D2BC8EE', 'P000002-02', 55),
('7B568DCF-4813-5CFB-B2B4-CADE48990CC1', 'P000003-01', 40),
('877C4EE5-CA82-5F97-876E-487D44E52221', 'P000003-02', 45);

INSERT INTO Trees (TreeID, PlotID, PlotKey, PlotNumber, TreeKey, TreeNumber, SpeciesCode, Created, Updated, UpdUser, RetrievalID, IsDeleted) VALUES
('7DB4B29F-76CB-5656-B5F9-7D68A39D3210', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 'P000001', 1, 'P000001-0001', 1, 202, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0),
('E5075B89-5646-51E5-AAFB-B750BA2AB8F6', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 'P000001', 1, 'P000001-0002', 2, 263, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0),
('E8A8E746-0FBF-59DB-A455-056D0DE70A63', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 'P000001', 1, 'P000001-0003', 3, 242, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0),
('1ADBC272-D1EF-5AD0-93C7-65121CF27C32', '9F829D5C-BD0D-517D-BFA7-70F6A7431CFA', 'P000002', 2, 'P000002-0001', 1, 122, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0),
('70F46D67-D642-5E9F-8EA8-EF3261637F3B', '9F829D5C-BD0D-517D-BFA7-70F6A7431CFA', 'P000002', 2, 'P000002-0002', 2, 202, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0),
('5E187D46-D76A-5B16-8E82-5CD1D005FC17', '2F6C0D27-379C-54DD-B6F0-C2D3AF28CF1A', 'P000003', 3, 'P000003-0001', 1, 351, '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0, 0);

INSERT INTO TreeMeasurements (MeasurementID, TreeMeasKey, TreeID, TreeKey, ProjectPeriodID, PeriodNumber, MinorPlot, TreeHistory, IDBH, TotalHeight, TreeAge, CrownRatio, Created, Updated, UpdUser, RetrievalID) VALUES
('F7A190A9-2CB8-56DE-9DD9-781280BDEFB5', 'P000001-0001-01', '7DB4B29F-76CB-5656-B5F9-7D68A39D3210', 'P000001-0001', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, 1, 1, 142, 98, 55, 40, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('FF712F88-6C6B-5B86-9230-B25E27B840C5', 'P000001-0001-02', '7DB4B29F-76CB-5656-B5F9-7D68A39D3210', 'P000001-0001', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, 1, 1, 171, 112, 65, 45, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('16041D34-F35C-56FF-BF52-06CC602D04EA', 'P000001-0002-01', 'E5075B89-5646-51E5-AAFB-B750BA2AB8F6', 'P000001-0002', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, 1, 1, 96, 71, 48, 35, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('8F32F1E7-E30B-5D99-9B3B-402EA0DF5A9A', 'P000001-0002-02', 'E5075B89-5646-51E5-AAFB-B750BA2AB8F6', 'P000001-0002', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, 1, 4, 97, 71, 58, 0, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('8DD66AAD-569E-5C86-B819-E9AE436081AA', 'P000001-0003-01', 'E8A8E746-0FBF-59DB-A455-056D0DE70A63', 'P000001-0003', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, NULL, NULL, NULL, NULL, NULL, NULL, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('55FB6DAA-A57C-514A-A6B0-557532700036', 'P000001-0003-02', 'E8A8E746-0FBF-59DB-A455-056D0DE70A63', 'P000001-0003', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, 2, 2, 52, 38, 15, 60, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('4831D806-C4D8-569E-A5BE-2FE52B8A2C40', 'P000002-0001-01', '1ADBC272-D1EF-5AD0-93C7-65121CF27C32', 'P000002-0001', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, 1, 1, 188, 105, 90, 30, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('CDA50456-824B-5994-9F86-E6EB8C8AE71E', 'P000002-0001-02', '1ADBC272-D1EF-5AD0-93C7-65121CF27C32', 'P000002-0001', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, 1, 1, 204, 110, 100, 30, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('26D57FC1-34E8-5F9E-89FB-1F0F1375FC1C', 'P000002-0002-01', '70F46D67-D642-5E9F-8EA8-EF3261637F3B', 'P000002-0002', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, 1, 1, 121, 88, 50, 45, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('FAB20A8E-D3D1-58E2-9537-971CECE0BE69', 'P000002-0002-02', '70F46D67-D642-5E9F-8EA8-EF3261637F3B', 'P000002-0002', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, 1, 3, 121, 88, 60, 0, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('89A95CF8-92DB-5B28-B88E-5CA5ECF34FC1', 'P000003-0001-01', '5E187D46-D76A-5B16-8E82-5CD1D005FC17', 'P000003-0001', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, 1, 1, 88, 62, 30, 50, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('177D9F04-4A4F-531B-AC84-933945041E5D', 'P000003-0001-02', '5E187D46-D76A-5B16-8E82-5CD1D005FC17', 'P000003-0001', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, 1, 1, 101, 70, 40, 55, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0);

INSERT INTO TreeCustomMeasurements (MeasurementID, TreeMeasKey, SnagStructureClass) VALUES
('F7A190A9-2CB8-56DE-9DD9-781280BDEFB5', 'P000001-0001-01', NULL),
('FF712F88-6C6B-5B86-9230-B25E27B840C5', 'P000001-0001-02', NULL),
('16041D34-F35C-56FF-BF52-06CC602D04EA', 'P000001-0002-01', NULL),
('8F32F1E7-E30B-5D99-9B3B-402EA0DF5A9A', 'P000001-0002-02', 2),
('8DD66AAD-569E-5C86-B819-E9AE436081AA', 'P000001-0003-01', NULL),
('55FB6DAA-A57C-514A-A6B0-557532700036', 'P000001-0003-02', NULL),
('4831D806-C4D8-569E-A5BE-2FE52B8A2C40', 'P000002-0001-01', NULL),
('CDA50456-824B-5994-9F86-E6EB8C8AE71E', 'P000002-0001-02', NULL),
('26D57FC1-34E8-5F9E-89FB-1F0F1375FC1C', 'P000002-0002-01', NULL),
('FAB20A8E-D3D1-58E2-9537-971CECE0BE69', 'P000002-0002-02', NULL),
('89A95CF8-92DB-5B28-B88E-5CA5ECF34FC1', 'P000003-0001-01', NULL),
('177D9F04-4A4F-531B-AC84-933945041E5D', 'P000003-0001-02', NULL);

-- Calculations so far: the first period only.
INSERT INTO TreeCalculations (CalculationID, TreeMeasKey, PerAcreExpansion, CalcDBH, CalcBA, CalcTotalHeight, Created, Updated, UpdUser, RetrievalID) VALUES
('F7A190A9-2CB8-56DE-9DD9-781280BDEFB5', 'P000001-0001-01', 5.0, 14.2, 1.1, 98.0, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('16041D34-F35C-56FF-BF52-06CC602D04EA', 'P000001-0002-01', 5.0, 9.6, 0.503, 71.0, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('4831D806-C4D8-569E-A5BE-2FE52B8A2C40', 'P000002-0001-01', 5.0, 18.8, 1.928, 105.0, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('26D57FC1-34E8-5F9E-89FB-1F0F1375FC1C', 'P000002-0002-01', 5.0, 12.1, 0.799, 88.0, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('89A95CF8-92DB-5B28-B88E-5CA5ECF34FC1', 'P000003-0001-01', 5.0, 8.8, 0.422, 62.0, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0);

INSERT INTO RegenMeasurements (MeasurementID, RegenMeasKey, PlotID, PlotKey, ProjectPeriodID, PlotNumber, MinorPlot, SpeciesCode, IDBH, StemCount, Remarks, Created, Updated, UpdUser, RetrievalID) VALUES
('DAD1F4EE-B85E-5A4C-A317-480651260AF8', 'P000001-01-1-263-5', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 'P000001', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, 1, 263, 5, 12, NULL, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('DF51985E-4C72-574D-9EB5-84F609CFE42F', 'P000001-01-2-242-3', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 'P000001', '1D3F5B7A-9C2E-4D6F-8A1B-2C3D4E5F6A7B', 1, 2, 242, 3, 4, NULL, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('80ED2572-B06F-5CB8-8E55-539DAAD71EB5', 'P000001-02-1-263-15', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 'P000001', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 1, 1, 263, 15, 9, NULL, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('7F352099-02EF-55BF-A95D-3E7B31E75EAA', 'P000002-02-1-202-8', '9F829D5C-BD0D-517D-BFA7-70F6A7431CFA', 'P000002', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 2, 1, 202, 8, 6, NULL, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0);

INSERT INTO RegenCustomMeasurements (MeasurementID, RegenMeasKey, CropCount) VALUES
('DAD1F4EE-B85E-5A4C-A317-480651260AF8', 'P000001-01-1-263-5', 4),
('DF51985E-4C72-574D-9EB5-84F609CFE42F', 'P000001-01-2-242-3', 1),
('80ED2572-B06F-5CB8-8E55-539DAAD71EB5', 'P000001-02-1-263-15', 3),
('7F352099-02EF-55BF-A95D-3E7B31E75EAA', 'P000002-02-1-202-8', 2);

INSERT INTO RegenCalculations (CalculationID, RegenMeasKey, PerAcreExpansion, CalcDBH, CalcBA, CalcRegenSDI, Created, Updated, UpdUser, RetrievalID) VALUES
('DAD1F4EE-B85E-5A4C-A317-480651260AF8', 'P000001-01-1-263-5', 50.0, 0.5, 0.001, NULL, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0),
('DF51985E-4C72-574D-9EB5-84F609CFE42F', 'P000001-01-2-242-3', 50.0, 0.3, 0.0, NULL, '2004-07-14 00:00:00', '2004-07-14 00:00:00', 'AppUser', 0);

INSERT INTO AnalysisProjects (ProjectID, Description, TUNSize, TUNFileName, REFFileName, CFIDataPathName, ProjectPathName, Created, Updated, UpdUser, RetrievalID) VALUES
('0F8FAD5B-D9CB-469F-A165-70867728950E', 'Cedar River CFI analysis', 1200, '0PCR_CFI.NTU', '0PCR_CFI.REF', 'CFIData', 'CFIAnalysis', '2004-01-05 00:00:00', '2004-01-05 00:00:00', 'AppUser', 0);

INSERT INTO AnalysisProjectGenerators (ID, ProjectID, FileName) VALUES
('AA7758CD-20AF-56EB-86CA-F4703014F822', '0F8FAD5B-D9CB-469F-A165-70867728950E', 'CFIReports.exe');

INSERT INTO AnalysisRuns (RunID, ProjectID, Title, Description, SelectedMeasurementYear, VolumeKey, VolumeSelection, ReportOption, MeasurementUnit, PlotSelectionBasis, PlotList, SeedlingMaxDBH, SaplingMaxDBH, PoletimberMaxDBH, SmallSawMaxDBH, LargeSawMaxDBH, FootNote1, FootNote2, Created, Updated, UpdUser, RetrievalID) VALUES
('99F6AB7A-0D48-533C-865E-D4DA4D6D106F', '0F8FAD5B-D9CB-469F-A165-70867728950E', 'Forested plots 2014', 'Volume by species on forested plots', 2014, 0, 1, 2, 0, 1, '', 1, 5, 9, 21, 41, 'Cedar River CFI', 'Second measurement', '2015-02-02 00:00:00', '2015-02-02 00:00:00', 'AppUser', 0);

INSERT INTO AnalysisRunSpecifications (SpecificationID, RunID, ProjectPeriodID, ColumnID, ComparisonTypeID, SpecificationNumber, ValueSet, Created, Updated, UpdUser, RetrievalID) VALUES
('A288DDF2-56B6-5B0E-8CA5-0E29A6416FAD', '99F6AB7A-0D48-533C-865E-D4DA4D6D106F', '2E4A6C8B-0D1F-4E3A-9B5C-7D9E1F3A5B7C', 'DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', 1, 0, '1', '2015-02-02 00:00:00', '2015-02-02 00:00:00', 'AppUser', 0);

-- Inventory reports and field data recorder (FDR). The report and FDR code read regeneration fields
-- from AppTables 6 and 7 (measurements, custom measurements), as it reads tree fields from 10 and 11:
-- the regeneration tables are numbered so (calculations 5). The tree and regeneration listings
-- print the period year in a PeriodNumber / ProjectPeriodID column. The recorder shows the codes of
-- plot status, tree history and problem 1.
UPDATE AppTables SET ID = ID + 100 WHERE ID IN (5, 6, 7);
UPDATE AppTables SET ID = 6 WHERE ID = 105;
UPDATE AppTables SET ID = 7 WHERE ID = 106;
UPDATE AppTables SET ID = 5 WHERE ID = 107;
UPDATE AppColumns SET TableID = CASE TableID WHEN 5 THEN 6 WHEN 6 THEN 7 ELSE 5 END WHERE TableID IN (5, 6, 7);

INSERT INTO AppColumns (ID, TableID, DataTypeID, CategoryTypeID, ColumnName, Description, Active) VALUES
('3C1E6F0A-7B2D-4E8C-9A5F-1D6B8E2C4A70', 10, 1, 2, 'PeriodNumber', 'Measurement period', 1),
('5E7A9C1B-3D4F-4A6B-8C0D-2E4F6A8B0C91', 6, 3, 2, 'ProjectPeriodID', 'Measurement period', 1);

UPDATE AppColumnCodes SET ShowInFDR = 1 WHERE ColumnID IN ('DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', 'F20BC9F8-9AED-5C59-B5F7-60506263C877', '331E8EE3-D8D7-5D73-947A-40F0AA93C437');

INSERT INTO ReportColumns (ReportSection, ReportGroup, ReportIndex, ColumnID, FieldFormat, TallyFormat) VALUES
('Plot', 1, 1, '6CB8240E-6A90-5C8E-A1AE-E481388A13A7', 'DATE,2', '__/__/____'),
('Plot', 1, 2, 'DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', '{0,7:0}', '_'),
('Plot', 1, 3, '0EE89241-1C7D-5D4B-8130-331388705AC5', 'TEXT,4,2', '____'),
('Plot', 1, 4, 'C605A079-58B0-55E4-8E4F-5E934A42F705', '{0,8:0}', '____'),
('Plot', 1, 5, '63F902BC-B54C-5514-83F8-24E673F2F284', '{0,5:0}', '__'),
('Plot', 1, 6, 'AE9FC71E-C5A4-55A1-951E-FE5427687B24', '{0,7:0}', '_'),
('Plot', 1, 7, '9BC3494A-9C2E-5A6C-94A5-1D89F0B0DB49', '{0,7:0}', '_.__'),
('Plot', 1, 8, 'BFF59DC5-05B9-5D28-AE77-460A23FABB06', '{0,6:0}', '___'),
('Plot', 1, 9, '45531CBE-F148-58AF-BA42-19191E1C9A93', '{0,6:0}', '___'),
('Plot', 1, 10, '2BE8F3F2-2CC7-5DC0-8914-8595DBB35C99', '{0,8:0}', '___'),
('Plot', 2, 1, '5B269386-A94C-554A-A004-B23312C80038', '{0,6:0}', '_'),
('Plot', 2, 2, 'B1DE931B-6CF3-5F97-80A5-4CB74D978E15', '{0,7:0}', '__'),
('Plot', 2, 3, '65BA92B1-4678-5457-A315-E1A5B4914216', '{0,8:0}', '___'),
('Plot', 2, 4, 'F1E804CF-D5AB-524B-9F1B-748C0634D45F', '{0,5:0}', '__'),
('Plot', 2, 5, 'FEC5A2DD-C4BB-5A65-ACF0-4965A7742927', '{0,6:0}', '___'),
('Plot', 2, 6, 'D6A3BCC7-A0A8-5D71-A948-812A55114F09', '{0,6:0}', '____'),
('Plot', 2, 7, '0FAC6CA3-BD0C-555F-861D-1C7891C6A4DB', '{0,7:0}', '___'),
('Plot', 2, 8, '23767B26-39FB-55C1-8B62-DF543A814035', '{0,6:0}', '__'),
('Plot', 2, 9, 'F49D9EF9-41DC-5098-A3A7-A27188E9142B', '{0,5:0}', '_'),
('Plot', 2, 10, 'AD34DEBF-6502-5B0D-A7AB-AC76C044EF4D', 'TEXT,12,2', '__________'),
('Plot', 2, 11, '9EE528EF-1E86-5A15-A5F3-8FA634CC22D3', '{0,5:0}', '_'),
('Plot', 2, 12, '1F825F90-58DC-5F75-94A7-EDFBF22BAED0', '{0,5:0}', '__'),
('Plot', 3, 1, 'F9E0FC3D-4CD6-548B-BA7B-A6E10439C94F', 'TEXT,60,2', '____________________________________________________________'),
('Tree', 1, 1, 'E8B0DB29-F3E8-57C7-8A20-262E9FE35676', '{0,6:0}', '____'),
('Tree', 1, 2, '6CC2FDC0-BBBF-5769-BA36-C6F5AB073646', '{0,6:0}', '___'),
('Tree', 1, 3, '3C1E6F0A-7B2D-4E8C-9A5F-1D6B8E2C4A70', '{0,6:0}', '____'),
('Tree', 1, 4, 'B2961D4E-D183-5FEE-8127-DEC46B206C05', '{0,6:0}', '_'),
('Tree', 1, 5, 'F20BC9F8-9AED-5C59-B5F7-60506263C877', '{0,6:0}', '_'),
('Tree', 1, 6, '7D3AE8B9-F562-5401-8C8B-31726A923139', '{0,6:0}', '___'),
('Tree', 1, 7, '669C8811-DE4E-5FAA-824E-C43A746728A2', '{0,6:0}', '___'),
('Tree', 1, 8, '8B07222C-189F-5750-983B-770D270550E3', '{0,5:0}', '___'),
('Tree', 1, 9, '2E97FA15-B0C0-5E62-9C3E-0EE15A7CAD59', '{0,6:0}', '__'),
('Tree', 1, 10, '77ECAC49-2E10-5D36-B758-6EE451000C65', '{0,5:0}', '__'),
('Tree', 1, 11, '26936CC1-FC86-539F-89CB-3DD1AE373879', '{0,5:0}', '__'),
('Tree', 1, 12, '331E8EE3-D8D7-5D73-947A-40F0AA93C437', '{0,5:0}', '__'),
('Tree', 1, 13, '8020A083-EB70-52BB-8E86-DEDFA0784F23', '{0,5:0}', '_'),
('Tree', 1, 14, 'B40A9D63-643A-5E12-9154-CBC8F5F6E1D0', '{0,5:0}', '__'),
('Tree', 1, 15, '564C6D66-2A8B-5F11-A666-AD7335D9A1E1', '{0,5:0}', '_'),
('Tree', 1, 16, 'E4701BFA-A4B5-5C30-9442-A21AAC91F45E', '{0,5:0}', '__'),
('Tree', 1, 17, 'CF899DA0-E68D-5EC9-AE28-CAC3F38FC939', '{0,5:0}', '_'),
('Tree', 1, 18, '802C4E75-E08D-5BF9-AE72-34E7AD75A708', '{0,6:0}', '_'),
('Regen', 1, 1, '5E7A9C1B-3D4F-4A6B-8C0D-2E4F6A8B0C91', '{0,6:0}', '____'),
('Regen', 1, 2, 'AC838699-11D9-549B-905A-E34B2B9423C1', '{0,6:0}', '_'),
('Regen', 1, 3, '303B06C3-4F42-5CCE-B2E7-7B183A1C22CC', '{0,8:0}', '___'),
('Regen', 1, 4, '98D38D24-A30E-5903-A877-CF678C064060', '{0,6:0}', '___'),
('Regen', 1, 5, '60781B94-EE3A-5EBC-83FB-545C66714982', '{0,7:0}', '___'),
('Regen', 1, 6, 'C8902872-148B-54C8-BC62-7456A064F7D4', '{0,6:0}', '__'),
('Regen', 1, 7, '2040CDEA-7C4F-5AF6-8D22-35FF1BE9018E', 'TEXT,30,2', '______________________________'),
('ReportLinesPerPage', 0, 0, NULL, '60', '56');

INSERT INTO ReportHeaders (ReportSection, ReportGroup, LineNumber, Header) VALUES
('Plot', 1, 1, 'YEAR   MEAS DATE STATUS  CREW  SEASON  GMP FCLASS  STOCK   AGE    SI  CANOPY'),
('Plot', 2, 1, 'YEAR  TYPE  STATE  COUNTY   MU  COMP  ELEV ASPECT SLOPE  POS  HABITAT        LF SOIL'),
('Plot', 3, 1, 'YEAR  PLOT REMARKS'),
('Tree', 1, 1, '  TREE  SPEC  YEAR MINOR  HIST   DBH  HGHT  AGE CROWN  CFD  BFD  PR1  SV1  PR2  SV2  PR3  SV3  SNAG'),
('Regen', 1, 1, '  YEAR MINOR SPECIES   DBH  STEMS  CROP  REMARKS');

INSERT INTO CFIFielderColumns (RecordType, DataOrder, ColumnID, DataLabel, DataType, DataLock, ShowPastData) VALUES
(0, 1, NULL, 'GUID', 0, 1, 0),
(0, 2, NULL, 'VERSION', 0, 1, 0),
(0, 3, NULL, 'PLOT', 1, 1, 0),
(0, 4, '6CB8240E-6A90-5C8E-A1AE-E481388A13A7', 'MEASDATE', 4, 0, 0),
(0, 5, 'DAD5B38C-01CA-51F2-9B35-9E013F7BEB1A', 'STATUS', 2, 0, 1),
(0, 6, '0EE89241-1C7D-5D4B-8130-331388705AC5', 'CREW', 3, 0, 0),
(1, 1, NULL, 'GUID', 0, 1, 0),
(1, 2, 'FEC5A2DD-C4BB-5A65-ACF0-4965A7742927', 'COMP', 1, 0, 0),
(1, 3, 'F1E804CF-D5AB-524B-9F1B-748C0634D45F', 'MU', 1, 0, 0),
(1, 4, 'AE9FC71E-C5A4-55A1-951E-FE5427687B24', 'FORCLASS', 1, 0, 1),
(1, 5, '23767B26-39FB-55C1-8B62-DF543A814035', 'SLOPE', 1, 0, 0),
(1, 6, '0FAC6CA3-BD0C-555F-861D-1C7891C6A4DB', 'ASPECT', 1, 0, 0),
(1, 7, '9EE528EF-1E86-5A15-A5F3-8FA634CC22D3', 'LANDFORM', 1, 0, 0),
(1, 8, 'D6A3BCC7-A0A8-5D71-A948-812A55114F09', 'ELEV', 1, 0, 0),
(1, 9, 'AD34DEBF-6502-5B0D-A7AB-AC76C044EF4D', 'HABITAT', 3, 0, 0),
(1, 10, '2BE8F3F2-2CC7-5DC0-8914-8595DBB35C99', 'CANOPY', 1, 0, 1),
(1, 11, '9BC3494A-9C2E-5A6C-94A5-1D89F0B0DB49', 'STOCK', 1, 0, 1),
(1, 12, 'BFF59DC5-05B9-5D28-AE77-460A23FABB06', 'STANDAGE', 1, 0, 1),
(1, 13, '1F825F90-58DC-5F75-94A7-EDFBF22BAED0', 'SOIL', 1, 0, 0),
(1, 14, 'F9E0FC3D-4CD6-548B-BA7B-A6E10439C94F', 'REMARKS', 3, 0, 0),
(2, 1, NULL, 'GUID', 0, 1, 0),
(2, 2, NULL, 'MEAS', 0, 1, 0),
(2, 3, 'E8B0DB29-F3E8-57C7-8A20-262E9FE35676', 'TREE', 1, 1, 0),
(2, 4, 'B2961D4E-D183-5FEE-8127-DEC46B206C05', 'MINOR', 1, 0, 1),
(2, 5, '6CC2FDC0-BBBF-5769-BA36-C6F5AB073646', 'SPECIES', 1, 0, 0),
(2, 6, 'F20BC9F8-9AED-5C59-B5F7-60506263C877', 'HISTORY', 2, 0, 0),
(2, 7, '7D3AE8B9-F562-5401-8C8B-31726A923139', 'DBH', 1, 0, 0),
(2, 8, '26936CC1-FC86-539F-89CB-3DD1AE373879', 'BFDEFECT', 1, 0, 0),
(2, 9, '8B07222C-189F-5750-983B-770D270550E3', 'AGE', 1, 0, 0),
(2, 10, '669C8811-DE4E-5FAA-824E-C43A746728A2', 'HGHT', 1, 0, 0),
(2, 11, '331E8EE3-D8D7-5D73-947A-40F0AA93C437', 'PROB1', 2, 0, 0),
(2, 12, '8020A083-EB70-52BB-8E86-DEDFA0784F23', 'SEV1', 1, 0, 0),
(2, 13, 'B40A9D63-643A-5E12-9154-CBC8F5F6E1D0', 'PROB2', 1, 0, 0),
(2, 14, '564C6D66-2A8B-5F11-A666-AD7335D9A1E1', 'SEV2', 1, 0, 0),
(2, 15, 'E4701BFA-A4B5-5C30-9442-A21AAC91F45E', 'PROB3', 1, 0, 0),
(2, 16, 'CF899DA0-E68D-5EC9-AE28-CAC3F38FC939', 'SEV3', 1, 0, 0),
(2, 17, '2E97FA15-B0C0-5E62-9C3E-0EE15A7CAD59', 'CROWN', 1, 0, 0),
(2, 18, '802C4E75-E08D-5BF9-AE72-34E7AD75A708', 'SNAGCL', 1, 0, 0),
(2, 19, 'AFEC40DE-0AEF-575E-99D6-33A2AEB83FCC', 'REMARKS', 3, 0, 0),
(3, 1, NULL, 'GUID', 0, 1, 0),
(3, 2, '303B06C3-4F42-5CCE-B2E7-7B183A1C22CC', 'SPECIES', 1, 0, 0),
(3, 3, 'AC838699-11D9-549B-905A-E34B2B9423C1', 'MINOR', 1, 0, 0),
(3, 4, '98D38D24-A30E-5903-A877-CF678C064060', 'DBH', 1, 0, 0),
(3, 5, '60781B94-EE3A-5EBC-83FB-545C66714982', 'STEMS', 1, 0, 0),
(3, 6, 'C8902872-148B-54C8-BC62-7456A064F7D4', 'CROP', 1, 0, 0),
(3, 7, '2040CDEA-7C4F-5AF6-8D22-35FF1BE9018E', 'REMARKS', 3, 0, 0);

-- Processing: what the processing steps need of the sample. The project's reservation code starts
-- with the processing zone (0P, Northwestern); live trees have history 0 and the history codes are
-- those the processing reads (0 live, 1 harvest, 2-4 mortality, 5 missed); the species name their
-- equations; every plot measurement has its site tree, its plot summary rows and each regeneration
-- record its calculation row; reference tables for the steps; two fuels transects on plot 1; the
-- FVS stand and tree columns.
UPDATE Reservations SET ReservationCode = '0PCR' WHERE ReservationCode = 'CR';
UPDATE Projects SET ReservationCode = '0PCR' WHERE ReservationCode = 'CR';
UPDATE TreeMeasurements SET TreeHistory = 0 WHERE TreeHistory IN (1, 2);
UPDATE AppColumnCodes SET CodeLabel = CASE Code WHEN '1' THEN 'Harvest' WHEN '2' THEN 'Mortality, salvable' WHEN '3' THEN 'Mortality, not salvable' WHEN '4' THEN 'Thinned' ELSE CodeLabel END
WHERE ColumnID = 'F20BC9F8-9AED-5C59-B5F7-60506263C877';
UPDATE VALSAVIK_FieldCodes SET CodeLabel = CASE Code WHEN '1' THEN 'Harvest' WHEN '2' THEN 'Mortality, salvable' WHEN '3' THEN 'Mortality, not salvable' WHEN '4' THEN 'Thinned' ELSE CodeLabel END
WHERE ColumnName = 'TreeHistory';
INSERT INTO AppColumnCodes (ColumnID, Code, CodeLabel) VALUES ('F20BC9F8-9AED-5C59-B5F7-60506263C877', '0', 'Live');
INSERT INTO VALSAVIK_FieldCodes (TableName, ColumnName, Code, CodeLabel) VALUES ('TreeMeasurements', 'TreeHistory', '0', 'Live');

UPDATE SpeciesMerchantabilityStandards SET VolumeEquation = 'NatVolEq',
    SiteIndexEquation = CASE SpeciesCode WHEN 202 THEN 'SI_NC128' WHEN 122 THEN 'SI_MEYER' WHEN 263 THEN 'SI_WH1' WHEN 242 THEN 'SI_ALEX' ELSE 'SI_RA1' END,
    FormClassEquation = CASE SpeciesCode WHEN 122 THEN 'BOFRPWEST' WHEN 263 THEN 'FLATHEAD1' WHEN 242 THEN 'FLATHEAD2' ELSE 'NWRO_EQUATION' END,
    TotalHeightEquation = CASE SpeciesCode WHEN 202 THEN 'WYKOFF' WHEN 122 THEN 'HGT_LNDBH' WHEN 263 THEN 'NWRO' WHEN 242 THEN 'HGT_MESC92' ELSE 'SPOKANE' END;
UPDATE SpeciesMerchantabilityStandards SET CUFTHeightEquation = TotalHeightEquation, BDFTHeightEquation = TotalHeightEquation;

UPDATE PlotMeasurements SET SISpecies = CASE PlotKey WHEN 'P000001' THEN 202 WHEN 'P000002' THEN 122 ELSE 351 END,
    SIAge = CASE PlotMeasKey WHEN 'P000001-01' THEN 55 WHEN 'P000001-02' THEN 65 WHEN 'P000002-01' THEN 90 WHEN 'P000002-02' THEN 100 WHEN 'P000003-01' THEN 30 ELSE 40 END,
    SITotalHeight = CASE PlotMeasKey WHEN 'P000001-01' THEN 98 WHEN 'P000001-02' THEN 112 WHEN 'P000002-01' THEN 105 WHEN 'P000002-02' THEN 110 WHEN 'P000003-01' THEN 62 ELSE 70 END;

INSERT INTO PlotSummaries (PlotMeasKey, VolumeKey)
SELECT PlotMeasurements.PlotMeasKey, VolumeKeys.VolumeKey
FROM PlotMeasurements, (SELECT 0 AS VolumeKey UNION ALL SELECT 1 UNION ALL SELECT 2 UNION ALL SELECT 3 UNION ALL SELECT 4) AS VolumeKeys;

INSERT INTO RegenCalculations (CalculationID, RegenMeasKey, PerAcreExpansion, CalcDBH, CalcBA, CalcRegenSDI, Created, Updated, UpdUser, RetrievalID) VALUES
('80ED2572-B06F-5CB8-8E55-539DAAD71EB5', 'P000001-02-1-263-15', 50.0, NULL, NULL, NULL, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0),
('7F352099-02EF-55BF-A95D-3E7B31E75EAA', 'P000002-02-1-202-8', 50.0, NULL, NULL, NULL, '2014-07-22 00:00:00', '2014-07-22 00:00:00', 'AppUser', 0);

INSERT INTO PerAcreExpansions (MinorPlot, PerAcreExpansion, Description) VALUES
(0, 0.0, 'Not on a minor plot'),
(1, 5.0, '1/5 acre'),
(2, 20.0, '1/20 acre'),
(3, 100.0, '1/100 acre');

-- Douglas-fir has two total height regressions: the first for plots of under 10 percent slope.
INSERT INTO SpeciesRegressions (RegressionID, ProjectID, SpeciesCode, DataItem, EqnDescription, CoefficientA, CoefficientB, CoefficientC, CoefficientD, DefaultValue) VALUES
('463D1CC0-212D-5533-A6D1-90AA4DAD0990', '0F8FAD5B-D9CB-469F-A165-70867728950E', 202, 'TotalHeight', 'WYKOFF', 5.0, -7.0, NULL, NULL, NULL),
('453643D5-869E-59DF-B8C2-68FAAB659805', '0F8FAD5B-D9CB-469F-A165-70867728950E', 202, 'TotalHeight', 'WYKOFF', 4.9, -6.5, NULL, NULL, NULL),
('20097213-CF3E-5FB7-BF09-99D69745F245', '0F8FAD5B-D9CB-469F-A165-70867728950E', 122, 'TotalHeight', 'HGT_LNDBH', -20.0, 44.0, NULL, NULL, NULL),
('6FF02B58-06F4-5856-8FDE-F95B97117D3C', '0F8FAD5B-D9CB-469F-A165-70867728950E', 263, 'TotalHeight', 'NWRO', 130.0, -6.0, -1.0, NULL, NULL),
('332AF17D-1921-5D1E-94A4-870DAF756A85', '0F8FAD5B-D9CB-469F-A165-70867728950E', 242, 'TotalHeight', 'HGT_MESC92', 10.0, 7.0, -0.05, NULL, NULL),
('AB0DFC94-0551-5A79-B1FF-6DEFEBC33223', '0F8FAD5B-D9CB-469F-A165-70867728950E', 351, 'TotalHeight', 'SPOKANE', 4.6, 5.5, NULL, NULL, NULL),
('603F9D30-E9A4-5045-9B23-0D2349B95EEA', '0F8FAD5B-D9CB-469F-A165-70867728950E', 202, 'FormClass', 'NWRO_EQUATION', 0.6, 0.76, 0.002, NULL, NULL),
('E75A1045-E505-5123-BDF3-655EC08A8C7B', '0F8FAD5B-D9CB-469F-A165-70867728950E', 122, 'FormClass', 'BOFRPWEST', 0.5, 0.7, 0.02, NULL, NULL),
('1AE08B86-3EB9-5DDC-9BB0-A81BABB9757B', '0F8FAD5B-D9CB-469F-A165-70867728950E', 263, 'FormClass', 'FLATHEAD1', 0.4, 0.78, NULL, NULL, NULL),
('F1E7A767-A405-5BBA-B7F1-C74A85428E49', '0F8FAD5B-D9CB-469F-A165-70867728950E', 242, 'FormClass', 'FLATHEAD2', 0.2, 0.7, 0.01, NULL, NULL),
('6C13B8A5-37C2-5522-B9C1-4419992D90FE', '0F8FAD5B-D9CB-469F-A165-70867728950E', 351, 'FormClass', 'NWRO_EQUATION', 0.3, 0.75, 0.001, NULL, NULL),
('46504D21-A88A-5CE6-B0B3-1CC70353793F', '0F8FAD5B-D9CB-469F-A165-70867728950E', 202, 'HarvDiaGrowth', NULL, NULL, NULL, NULL, NULL, 0.15),
('D322BAB7-8084-5D15-90FD-4304A3D8A09D', '0F8FAD5B-D9CB-469F-A165-70867728950E', 122, 'HarvDiaGrowth', NULL, NULL, NULL, NULL, NULL, 0.12),
('07D397F7-E216-5C13-9D68-77EE45A19AF9', '0F8FAD5B-D9CB-469F-A165-70867728950E', 263, 'HarvDiaGrowth', NULL, NULL, NULL, NULL, NULL, 0.14),
('A32BA719-824C-5A3D-8977-33A9DCEEDD9F', '0F8FAD5B-D9CB-469F-A165-70867728950E', 242, 'HarvDiaGrowth', NULL, NULL, NULL, NULL, NULL, 0.1),
('59789C88-2A15-5F1D-B550-EEDE00A6B908', '0F8FAD5B-D9CB-469F-A165-70867728950E', 351, 'HarvDiaGrowth', NULL, NULL, NULL, NULL, NULL, 0.2);

INSERT INTO SpeciesRegressionCriteria (RegressionID, SpeciesCode, DataItem, RecordNumber, ColumnID, CheckPeriodNumber, CheckComparator, CheckValueList) VALUES
('463D1CC0-212D-5533-A6D1-90AA4DAD0990', 202, 'TotalHeight', 1, '23767B26-39FB-55C1-8B62-DF543A814035', 1, 'LT', '10'),
('463D1CC0-212D-5533-A6D1-90AA4DAD0990', 202, 'TotalHeight', 2, '23767B26-39FB-55C1-8B62-DF543A814035', 2, 'LT', '10');

INSERT INTO SiteIndexNC128 (SpeciesCode, RegressionCoeffA, RegressionCoeffB, RegressionCoeffC, RegressionCoeffD, RegressionCoeffE) VALUES
(202, 1.0, 1.0, -0.02, -0.5, 0.0);

INSERT INTO SiteIndexMeyer (AgeClass, AACoef, BBCoef, CCCoef, DDCoef) VALUES
(9, 0.0, 0.9, 0.0, 0.0),
(10, 0.0, 0.85, 0.0, 0.0),
(11, 0.0, 0.8, 0.0, 0.0);

INSERT INTO SpeciesNationalVolumeParms SELECT SpeciesCode, SpeciesName, 6, '01', 'F01FW3W' || SpeciesCode, 9.0, 5.0, 0.0, 0.0, 'F', 0.0, 0.0, 0.0, 0.0, 0, 0.0, 0.0, 80, 0.0, 0.9, '', 0, 6.0, 4.0, 1.0,
    1, 1, 1, 1, 1, 1, 1, '01', 'L', 0, 0, 'C',
    'N', 0, 0, 16.0, 8.0, 8.0, 8.0, 16.0, 6.0, 4.0, 1.0, 0.5, 0.9, 2.0, 0.0, 9.0
FROM Species;

INSERT INTO FuelsTransects (FuelTransectID, PlotID, PlotNumber, TransectNumber, DirectionToTransect, DistanceToTransect, DirectionOfTransect, TransectSlope, [1HRTranLen], [10HRTranLen], [100HRTranLen], [1000HRTranLen], DuffDepth1, DuffDepth2, LitterHeight1, LitterHeight2, Fuels1HourTally, Fuels10HourTally, Fuels100HourTally) VALUES
('8FACF148-D64D-5899-8ABE-02AC14471324', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 1, 1, 90, 20.0, 90, 30, 6.0, 12.0, 12.0, 50.0, 1.5, 2.5, 0.5, 1.0, 10, 6, 2),
('BC88EA18-5AD5-5EA6-AD77-E9E739F3C9DF', 'C471D7CF-EF79-582D-AF7C-7906F2034053', 1, 2, 270, 20.0, 270, NULL, NULL, NULL, NULL, NULL, 2.0, NULL, 1.0, 0.5, 4, 2, 0);

INSERT INTO FuelsTransect1000HrPieces (FuelPieceID, FuelTransectID, TallyNumber, SpeciesCode, FuelsSoundness, Diameter, Tons) VALUES
('B3F7B8D6-F938-500D-83AB-ECC404D6CD85', '8FACF148-D64D-5899-8ABE-02AC14471324', 1, 202, 'S', 5.0, NULL),
('D8133D04-1F4D-55C5-816F-DF2F489DD686', '8FACF148-D64D-5899-8ABE-02AC14471324', 2, 263, 'R', 4.0, NULL),
('C8B79388-3B75-57DD-B357-805BE5DAE0B0', 'BC88EA18-5AD5-5EA6-AD77-E9E739F3C9DF', 1, 242, NULL, 3.0, NULL);

-- FVS: the stand columns in FVS_StandInit order (Stand_ID also gives PlotNumber), the tree columns
-- in FVS_TreeInit order, one grouping column; forest types and damage codes to convert.
INSERT INTO FVSInitializationData (FieldNumber, FVSTableName, FVSFieldName, FVSFieldDataType, FVSValue, ColumnID, MeasurementNumber, FVSLookupTable) VALUES
(1, 'FVS_StandInit', 'Stand_ID', 'TEXT', NULL, '5B269386-A94C-554A-A004-B23312C80038', NULL, NULL),
(2, 'FVS_StandInit', 'Variant', 'TEXT', 'PN', NULL, NULL, NULL),
(3, 'FVS_StandInit', 'Inv_Year', 'LONG', NULL, '6CB8240E-6A90-5C8E-A1AE-E481388A13A7', NULL, NULL),
(4, 'FVS_StandInit', 'Groups', 'TEXT', NULL, NULL, NULL, NULL),
(5, 'FVS_StandInit', 'AddFiles', 'TEXT', NULL, NULL, NULL, NULL),
(6, 'FVS_StandInit', 'FVSKeywords', 'TEXT', NULL, NULL, NULL, NULL),
(7, 'FVS_StandInit', 'Latitude', 'DOUBLE', '47.4', NULL, NULL, NULL),
(8, 'FVS_StandInit', 'Longitude', 'DOUBLE', '121.9', NULL, NULL, NULL),
(9, 'FVS_StandInit', 'Region', 'LONG', '6', NULL, NULL, NULL),
(10, 'FVS_StandInit', 'Forest', 'LONG', '1', NULL, NULL, NULL),
(11, 'FVS_StandInit', 'District', 'LONG', NULL, NULL, NULL, NULL),
(12, 'FVS_StandInit', 'Compartment', 'LONG', NULL, 'FEC5A2DD-C4BB-5A65-ACF0-4965A7742927', NULL, NULL),
(13, 'FVS_StandInit', 'Location', 'LONG', NULL, NULL, NULL, NULL),
(14, 'FVS_StandInit', 'Ecoregion', 'TEXT', NULL, NULL, NULL, NULL),
(15, 'FVS_StandInit', 'PV_Code', 'TEXT', NULL, NULL, NULL, NULL),
(16, 'FVS_StandInit', 'PV_Ref_Code', 'LONG', NULL, NULL, NULL, NULL),
(17, 'FVS_StandInit', 'Age', 'LONG', NULL, 'BFF59DC5-05B9-5D28-AE77-460A23FABB06', NULL, NULL),
(18, 'FVS_StandInit', 'Aspect', 'DOUBLE', NULL, '0FAC6CA3-BD0C-555F-861D-1C7891C6A4DB', NULL, NULL),
(19, 'FVS_StandInit', 'Slope', 'DOUBLE', NULL, '23767B26-39FB-55C1-8B62-DF543A814035', NULL, NULL),
(20, 'FVS_StandInit', 'Elevation', 'DOUBLE', NULL, 'D6A3BCC7-A0A8-5D71-A948-812A55114F09', NULL, NULL),
(21, 'FVS_StandInit', 'ElevFt', 'DOUBLE', NULL, 'D6A3BCC7-A0A8-5D71-A948-812A55114F09', NULL, NULL),
(22, 'FVS_StandInit', 'Basal_Area_Factor', 'DOUBLE', '0', NULL, NULL, NULL),
(23, 'FVS_StandInit', 'Inv_Plot_Size', 'DOUBLE', NULL, '12369E8B-9521-526C-9CE1-ECEEE6CE3FED', NULL, NULL),
(24, 'FVS_StandInit', 'Brk_DBH', 'DOUBLE', '999', NULL, NULL, NULL),
(25, 'FVS_StandInit', 'Num_Plots', 'LONG', '1', NULL, NULL, NULL),
(26, 'FVS_StandInit', 'NonStk_Plots', 'LONG', '0', NULL, NULL, NULL),
(27, 'FVS_StandInit', 'Sam_Wt', 'DOUBLE', '1', NULL, NULL, NULL),
(28, 'FVS_StandInit', 'Stk_Pcnt', 'DOUBLE', '100', NULL, NULL, NULL),
(29, 'FVS_StandInit', 'DG_Trans', 'LONG', '0', NULL, NULL, NULL),
(30, 'FVS_StandInit', 'DG_Measure', 'LONG', '10', NULL, NULL, NULL),
(31, 'FVS_StandInit', 'HTG_Trans', 'LONG', '0', NULL, NULL, NULL),
(32, 'FVS_StandInit', 'HTG_Measure', 'LONG', '10', NULL, NULL, NULL),
(33, 'FVS_StandInit', 'Mort_Measure', 'LONG', '10', NULL, NULL, NULL),
(34, 'FVS_StandInit', 'Max_BA', 'DOUBLE', NULL, NULL, NULL, NULL),
(35, 'FVS_StandInit', 'Max_SDI', 'DOUBLE', NULL, NULL, NULL, NULL),
(36, 'FVS_StandInit', 'Site_Species', 'TEXT', NULL, NULL, NULL, NULL),
(37, 'FVS_StandInit', 'Site_Index', 'DOUBLE', NULL, '45531CBE-F148-58AF-BA42-19191E1C9A93', NULL, NULL),
(38, 'FVS_StandInit', 'Model_Type', 'LONG', NULL, NULL, NULL, NULL),
(39, 'FVS_StandInit', 'Physio_Region', 'LONG', NULL, NULL, NULL, NULL),
(40, 'FVS_StandInit', 'Forest_Type', 'LONG', NULL, 'AE9FC71E-C5A4-55A1-951E-FE5427687B24', NULL, 'FVSCrossWalk'),
(41, 'FVS_StandInit', 'State', 'LONG', NULL, 'B1DE931B-6CF3-5F97-80A5-4CB74D978E15', NULL, NULL),
(42, 'FVS_StandInit', 'County', 'LONG', NULL, '65BA92B1-4678-5457-A315-E1A5B4914216', NULL, NULL),
(43, 'FVS_StandInit', 'Fuel_Model', 'LONG', NULL, NULL, NULL, NULL),
(44, 'FVS_StandInit', 'Fuel_0_25_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(45, 'FVS_StandInit', 'Fuel_25_1_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(46, 'FVS_StandInit', 'Fuel_1_3_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(47, 'FVS_StandInit', 'Fuel_3_6_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(48, 'FVS_StandInit', 'Fuel_6_12_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(49, 'FVS_StandInit', 'Fuel_12_20_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(50, 'FVS_StandInit', 'Fuel_20_35_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(51, 'FVS_StandInit', 'Fuel_35_50_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(52, 'FVS_StandInit', 'Fuel_gt_50_H', 'DOUBLE', NULL, NULL, NULL, NULL),
(53, 'FVS_StandInit', 'Fuel_0_25_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(54, 'FVS_StandInit', 'Fuel_25_1_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(55, 'FVS_StandInit', 'Fuel_1_3_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(56, 'FVS_StandInit', 'Fuel_3_6_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(57, 'FVS_StandInit', 'Fuel_6_12_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(58, 'FVS_StandInit', 'Fuel_12_20_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(59, 'FVS_StandInit', 'Fuel_20_35_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(60, 'FVS_StandInit', 'Fuel_35_50_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(61, 'FVS_StandInit', 'Fuel_gt_50_S', 'DOUBLE', NULL, NULL, NULL, NULL),
(62, 'FVS_StandInit', 'Fuel_Litter', 'DOUBLE', NULL, NULL, NULL, NULL),
(63, 'FVS_StandInit', 'Fuel_Duff', 'DOUBLE', NULL, NULL, NULL, NULL),
(64, 'FVS_StandInit', 'Photo_Ref', 'LONG', NULL, NULL, NULL, NULL),
(65, 'FVS_StandInit', 'Photo_code', 'TEXT', NULL, NULL, NULL, NULL),
(1, 'FVS_TreeInit', 'Stand_ID', 'TEXT', NULL, NULL, NULL, NULL),
(2, 'FVS_TreeInit', 'StandPlot_ID', 'TEXT', NULL, NULL, NULL, NULL),
(3, 'FVS_TreeInit', 'Plot_ID', 'LONG', NULL, NULL, NULL, NULL),
(4, 'FVS_TreeInit', 'Tree_ID', 'LONG', NULL, NULL, NULL, NULL),
(5, 'FVS_TreeInit', 'Tree_Count', 'DOUBLE', NULL, NULL, NULL, NULL),
(6, 'FVS_TreeInit', 'History', 'LONG', NULL, NULL, NULL, NULL),
(7, 'FVS_TreeInit', 'Species', 'TEXT', NULL, NULL, NULL, NULL),
(8, 'FVS_TreeInit', 'DBH', 'DOUBLE', NULL, '7442CF6C-5ED6-5B77-A671-246B8CFF8B83', NULL, NULL),
(9, 'FVS_TreeInit', 'DG', 'DOUBLE', NULL, NULL, NULL, NULL),
(10, 'FVS_TreeInit', 'Ht', 'DOUBLE', NULL, '6258B8C7-22CA-5EED-BEDF-BFBC5B0E2770', NULL, NULL),
(11, 'FVS_TreeInit', 'HTG', 'DOUBLE', NULL, NULL, NULL, NULL),
(12, 'FVS_TreeInit', 'HtTopK', 'DOUBLE', NULL, NULL, NULL, NULL),
(13, 'FVS_TreeInit', 'CrRatio', 'LONG', NULL, '2E97FA15-B0C0-5E62-9C3E-0EE15A7CAD59', NULL, NULL),
(14, 'FVS_TreeInit', 'Damage1', 'LONG', NULL, '331E8EE3-D8D7-5D73-947A-40F0AA93C437', NULL, NULL),
(15, 'FVS_TreeInit', 'Severity1', 'LONG', NULL, NULL, NULL, NULL),
(16, 'FVS_TreeInit', 'Damage2', 'LONG', NULL, NULL, NULL, NULL),
(17, 'FVS_TreeInit', 'Severity2', 'LONG', NULL, NULL, NULL, NULL),
(18, 'FVS_TreeInit', 'Damage3', 'LONG', 'Dwarf Mistletoe', '9209A48A-0761-582B-BFDC-0DEA24BF5C81', NULL, NULL),
(19, 'FVS_TreeInit', 'Severity3', 'LONG', NULL, NULL, NULL, NULL),
(20, 'FVS_TreeInit', 'TreeValue', 'LONG', NULL, NULL, NULL, NULL),
(21, 'FVS_TreeInit', 'Prescription', 'LONG', NULL, NULL, NULL, NULL),
(22, 'FVS_TreeInit', 'Age', 'LONG', NULL, '8B07222C-189F-5750-983B-770D270550E3', NULL, NULL),
(23, 'FVS_TreeInit', 'Slope', 'LONG', NULL, NULL, NULL, NULL),
(24, 'FVS_TreeInit', 'Aspect', 'LONG', NULL, NULL, NULL, NULL),
(25, 'FVS_TreeInit', 'PV_Code', 'TEXT', NULL, NULL, NULL, NULL),
(26, 'FVS_TreeInit', 'TopoCode', 'LONG', NULL, NULL, NULL, NULL),
(27, 'FVS_TreeInit', 'SitePrep', 'LONG', NULL, NULL, NULL, NULL),
(1, 'Groups', 'Compartment', 'TEXT', NULL, 'FEC5A2DD-C4BB-5A65-ACF0-4965A7742927', NULL, NULL);

INSERT INTO FVSCrossWalk (FVSVariable, FVSCode, FVSLabel, CFIVariable, CFICode) VALUES
('Forest_Type', '201', 'Douglas-fir', 'ForestClassification', '1'),
('Forest_Type', '301', 'Western hemlock', 'ForestClassification', '2');

INSERT INTO FVSDamageCodes (FVSDamageLabel, FVSDamageCode, CFICode) VALUES
('Broken top', '96', '25'),
('Dwarf mistletoe', '30', '41'),
('Root disease', '60', '11');
