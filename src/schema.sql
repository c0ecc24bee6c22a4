-- Tables that SALTIRSOIL_M reads and writes. The program opens the database through its OleDb
-- stand-in (stubs/OleDb.vb), which hands the work on to SQLite: make a database with
--   sqlite3 MyData.mdb < schema.sql
-- and open MyData.mdb with File > Data Base. Output_* tables are made by each batch run.

CREATE TABLE Weather_Stations (Station TEXT, Climate_id INTEGER, latitude TEXT, longitude TEXT, [altitude / m] FLOAT, UTMx FLOAT, UTMy FLOAT);

CREATE TABLE Batch_Clim (Climate_id INTEGER, month INTEGER, Tavg FLOAT, Tmax FLOAT, Tmin FLOAT, RHavg FLOAT, RHmax FLOAT, RHmin FLOAT, RADIAC FLOAT, [Sunlight / h] FLOAT, Wind_speed FLOAT, [R / mm] FLOAT, [Rf / day] FLOAT, [ET0(DD) / mm] FLOAT, [ET0(Th) / mm] FLOAT, [ET0(PM) / mm] FLOAT, [ET0(Ha) / mm] FLOAT, [ET0(BC) / mm] FLOAT);

CREATE TABLE Batch_Soil (Soil_id INTEGER, layer_id INTEGER, [top / cm] FLOAT, [bottom / cm] FLOAT, [sand (%)] FLOAT, [silt (%)] FLOAT, [clay (%)] FLOAT, WCgsat FLOAT, WCvfc FLOAT, WCvwp FLOAT, bdfc FLOAT, [stones (%)] FLOAT, [CCE (%)] FLOAT, [SOM (%)] FLOAT, [Gypsum (%)] FLOAT, [log pCO2] FLOAT);

-- Annual crops (Crop_id >= 100): 12 monthly rows a Crop_id, written by Tools > Annual Crop Coefficients.
CREATE TABLE Batch_Annual_Crops_Growth (Crop_id INTEGER, month INTEGER, Kcb FLOAT, [rd / cm] FLOAT, shaded_area FLOAT);
CREATE TABLE Batch_Annual_Crops_Irrigat (Irrigat_id INTEGER, [Ijan / mm] FLOAT, [Ifeb / mm] FLOAT, [Imar / mm] FLOAT, [Iapr / mm] FLOAT, [Imay / mm] FLOAT, [Ijun / mm] FLOAT, [Ijul / mm] FLOAT, [Iaug / mm] FLOAT, [Isep / mm] FLOAT, [Ioct / mm] FLOAT, [Inov / mm] FLOAT, [Idec / mm] FLOAT, [Ifjan / day] FLOAT, [Iffeb / day] FLOAT, [Ifmar / day] FLOAT, [Ifapr / day] FLOAT, [Ifmay / day] FLOAT, [Ifjun / day] FLOAT, [Ifjul / day] FLOAT, [Ifaug / day] FLOAT, [Ifsep / day] FLOAT, [Ifoct / day] FLOAT, [Ifnov / day] FLOAT, [Ifdec / day] FLOAT, wetted_soil FLOAT, [%ET1] FLOAT, [%ET2] FLOAT, [%ET3] FLOAT, [%ET4] FLOAT);

-- Tree crops (Crop_id < 100): one row a Crop_id.
CREATE TABLE Batch_Tree_Crops_Growth (Crop_id INTEGER, [rd / cm] FLOAT, Kcbjan FLOAT, Kcbfeb FLOAT, Kcbmar FLOAT, Kcbapr FLOAT, Kcbmay FLOAT, Kcbjun FLOAT, Kcbjul FLOAT, Kcbaug FLOAT, Kcbsep FLOAT, Kcboct FLOAT, Kcbnov FLOAT, Kcbdec FLOAT, Shaded_Area_fraction FLOAT);
CREATE TABLE Batch_Tree_Crops_Irrigat (Irrigat_id INTEGER, [Iannual / mm] FLOAT, [Ijan / Iannual] FLOAT, [Ifeb / Iannual] FLOAT, [Imar / Iannual] FLOAT, [Iapr / Iannual] FLOAT, [Imay / Iannual] FLOAT, [Ijun / Iannual] FLOAT, [Ijul / Iannual] FLOAT, [Iaug / Iannual] FLOAT, [Isep / Iannual] FLOAT, [Ioct / Iannual] FLOAT, [Inov / Iannual] FLOAT, [Idec / Iannual] FLOAT, [Ifannual / day] FLOAT, [Ifjan / Ifannual] FLOAT, [Iffeb / Ifannual] FLOAT, [Ifmar / Ifannual] FLOAT, [Ifapr / Ifannual] FLOAT, [Ifmay / Ifannual] FLOAT, [Ifjun / Ifannual] FLOAT, [Ifjul / Ifannual] FLOAT, [Ifaug / Ifannual] FLOAT, [Ifsep / Ifannual] FLOAT, [Ifoct / Ifannual] FLOAT, [Ifnov / Ifannual] FLOAT, [Ifdec / Ifannual] FLOAT, wetted_soil FLOAT, [%ET1] FLOAT, [%ET2] FLOAT, [%ET3] FLOAT, [%ET4] FLOAT);

CREATE TABLE Batch_Wat (Water_id INTEGER, month INTEGER, [sodium / mM] FLOAT, [potassium / mM] FLOAT, [calcium / mM] FLOAT, [magnesium / mM] FLOAT, [chloride / mM] FLOAT, [nitrate / mM] FLOAT, [sulfate / mM] FLOAT, [alkalinity / mN] FLOAT);

-- A table of simulation cases; Simulations > Batch Data runs the table whose name it is given.
-- ET0 assessment: 0 Thornthwaite, 1 Penman-Monteith, 2 Hargreaves, 3 Blaney-Criddle, 4 the ET0(DD) column.
-- The last six columns are 0/1 flags for the soil solutions to compute.
CREATE TABLE Batch_Simulations (FID INTEGER, Climate_id INTEGER, Soil_id INTEGER, Water_id INTEGER, Irrigat_id INTEGER, Crop_id INTEGER, [sim_depth / cm] FLOAT, [devap / cm] FLOAT, layers INTEGER, pedotransfer INTEGER, [ET0 assessment] INTEGER, [Mean field moisture] INTEGER, [Mean field capacity] INTEGER, [Mean saturation] INTEGER, Drainage INTEGER, [Point field capacity] INTEGER, [Point saturation] INTEGER);

-- The crops of each yearly rotation, in order (crop_order), for Tools > Annual Crop Coefficients.
CREATE TABLE Annual_Crops_Rotation (Crop_id INTEGER, crop_order INTEGER, crop TEXT, sowing_day INTEGER, sowing_month INTEGER, [duration / day] INTEGER, stage1_frac FLOAT, stage2_frac FLOAT, stage3_frac FLOAT, stage4_frac FLOAT, Kcb1 FLOAT, Kcb2 FLOAT, Kcb3 FLOAT, Kcb4 FLOAT, [rd_max / cm] FLOAT, shaded_area_max FLOAT);

-- log K at 25 C, read by position into K(1..30). A log K of 0 switches a pair off.
CREATE TABLE Thermo_Constants (Const_id INTEGER, log_K_termo FLOAT);
INSERT INTO Thermo_Constants VALUES (1, -1.468); -- CO2(g) = CO2(aq)
INSERT INTO Thermo_Constants VALUES (2, -14.0); -- H2O = H+ + OH-
INSERT INTO Thermo_Constants VALUES (3, -6.352); -- CO2(aq) + H2O = H+ + HCO3-
INSERT INTO Thermo_Constants VALUES (4, -10.329); -- HCO3- = H+ + CO3 2-
INSERT INTO Thermo_Constants VALUES (5, -8.48); -- calcite = Ca2+ + CO3 2-
INSERT INTO Thermo_Constants VALUES (6, -4.58); -- gypsum = Ca2+ + SO4 2- + 2 H2O
INSERT INTO Thermo_Constants VALUES (7, -0.18); -- NaOH
INSERT INTO Thermo_Constants VALUES (8, -0.46); -- KOH
INSERT INTO Thermo_Constants VALUES (9, 1.22); -- CaOH+
INSERT INTO Thermo_Constants VALUES (10, 2.56); -- MgOH+
INSERT INTO Thermo_Constants VALUES (11, 0); -- NaCl (off)
INSERT INTO Thermo_Constants VALUES (12, 0); -- KCl (off)
INSERT INTO Thermo_Constants VALUES (13, 0); -- CaCl+ (off)
INSERT INTO Thermo_Constants VALUES (14, 0); -- MgCl+ (off)
INSERT INTO Thermo_Constants VALUES (15, 0); -- NaNO3 (off)
INSERT INTO Thermo_Constants VALUES (16, 0); -- KNO3 (off)
INSERT INTO Thermo_Constants VALUES (17, 0); -- CaNO3+ (off)
INSERT INTO Thermo_Constants VALUES (18, 0); -- MgNO3+ (off)
INSERT INTO Thermo_Constants VALUES (19, 0.7); -- NaSO4-
INSERT INTO Thermo_Constants VALUES (20, 0.85); -- KSO4-
INSERT INTO Thermo_Constants VALUES (21, 2.3); -- CaSO4
INSERT INTO Thermo_Constants VALUES (22, 2.37); -- MgSO4
INSERT INTO Thermo_Constants VALUES (23, -0.25); -- NaHCO3
INSERT INTO Thermo_Constants VALUES (24, 0); -- KHCO3 (off)
INSERT INTO Thermo_Constants VALUES (25, 1.106); -- CaHCO3+
INSERT INTO Thermo_Constants VALUES (26, 1.07); -- MgHCO3+
INSERT INTO Thermo_Constants VALUES (27, 1.27); -- NaCO3-
INSERT INTO Thermo_Constants VALUES (28, 0); -- KCO3- (off)
INSERT INTO Thermo_Constants VALUES (29, 3.224); -- CaCO3
INSERT INTO Thermo_Constants VALUES (30, 2.98); -- MgCO3

-- Charge (as a magnitude) and equivalent conductance (S cm2/eq, 25 C) by position: ion(1..12),
-- then the ion pairs parion(1..12) (OH-, Cl-, NO3- pairs of Na, K, Ca, Mg), whose conductance is not counted.
CREATE TABLE Ion_Parameters (Ion_id INTEGER, charge FLOAT, conduct FLOAT);
INSERT INTO Ion_Parameters VALUES (1, 1, 349.8); -- H+
INSERT INTO Ion_Parameters VALUES (2, 1, 198.6); -- OH-
INSERT INTO Ion_Parameters VALUES (3, 1, 50.1); -- Na+
INSERT INTO Ion_Parameters VALUES (4, 1, 73.5); -- K+
INSERT INTO Ion_Parameters VALUES (5, 2, 59.5); -- Ca2+
INSERT INTO Ion_Parameters VALUES (6, 2, 53.1); -- Mg2+
INSERT INTO Ion_Parameters VALUES (7, 1, 76.35); -- Cl-
INSERT INTO Ion_Parameters VALUES (8, 1, 71.46); -- NO3-
INSERT INTO Ion_Parameters VALUES (9, 2, 80.0); -- SO4 2-
INSERT INTO Ion_Parameters VALUES (10, 1, 44.5); -- HCO3-
INSERT INTO Ion_Parameters VALUES (11, 2, 69.3); -- CO3 2-
INSERT INTO Ion_Parameters VALUES (12, 0, 0); -- CO2(aq)
INSERT INTO Ion_Parameters VALUES (13, 0, 0); -- NaOH
INSERT INTO Ion_Parameters VALUES (14, 0, 0); -- KOH
INSERT INTO Ion_Parameters VALUES (15, 1, 0); -- CaOH+
INSERT INTO Ion_Parameters VALUES (16, 1, 0); -- MgOH+
INSERT INTO Ion_Parameters VALUES (17, 0, 0); -- NaCl
INSERT INTO Ion_Parameters VALUES (18, 0, 0); -- KCl
INSERT INTO Ion_Parameters VALUES (19, 1, 0); -- CaCl+
INSERT INTO Ion_Parameters VALUES (20, 1, 0); -- MgCl+
INSERT INTO Ion_Parameters VALUES (21, 0, 0); -- NaNO3
INSERT INTO Ion_Parameters VALUES (22, 0, 0); -- KNO3
INSERT INTO Ion_Parameters VALUES (23, 1, 0); -- CaNO3+
INSERT INTO Ion_Parameters VALUES (24, 1, 0); -- MgNO3+

-- EC (dS/m) = especifica + incremento * sum of charge * conductance * 1000 * concentration (mol/l).
CREATE TABLE Coeff_EC_Equation (Coeff_id INTEGER, value FLOAT);
INSERT INTO Coeff_EC_Equation VALUES (1, 0);
INSERT INTO Coeff_EC_Equation VALUES (2, 0.001);
