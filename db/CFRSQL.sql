-- CFRSQL: a small excerpt of the regulations database behind the CFR services (stubs/services/CFRServices.vb).
-- Plain schema and seed data for the SQL Server stand-in (stubs/sqlserver). One row per table-of-contents entry
-- (ItemLevel 1 = ti0, the list of titles; 2 title, 3 subtitle, 4 chapter, 5 subchapter, 6 part) and per section
-- (ItemLevel 7, with its text in Body). An ID extends its parent's: ti21st-ch1scBpn101sn9 is section 9 of part 101.
CREATE TABLE CFRItems (ItemID varchar(80) PRIMARY KEY, ParentID varchar(80), ItemLevel int, Seq int,
  Heading varchar(255), Body text);
INSERT INTO CFRItems VALUES
 ('ti0', NULL, 1, 0, 'Code of Federal Regulations', NULL),
 ('ti7', 'ti0', 2, 7, 'Title 7 - Agriculture', NULL),
 ('ti7stA', 'ti7', 3, 1, 'Subtitle A - Office of the Secretary of Agriculture', NULL),
 ('ti7stApn1', 'ti7stA', 6, 1, 'Part 1 - Administrative Regulations', NULL),
 ('ti7stApn1sn1', 'ti7stApn1', 7, 1, '1.1 Purpose and scope.',
  'This part sets out the procedures by which the Department makes its records available to the public on request.'),
 ('ti7stB', 'ti7', 3, 2, 'Subtitle B - Regulations of the Department of Agriculture', NULL),
 ('ti7stBch1', 'ti7stB', 4, 1, 'Chapter I - Agricultural Marketing Service (Standards, Inspections, Marketing Practices)', NULL),
 ('ti21', 'ti0', 2, 21, 'Title 21 - Food and Drugs', NULL),
 ('ti21st-ch1', 'ti21', 4, 1, 'Chapter I - Food and Drug Administration, Department of Health and Human Services', NULL),
 ('ti21st-ch1scA', 'ti21st-ch1', 5, 1, 'Subchapter A - General', NULL),
 ('ti21st-ch1scApn1', 'ti21st-ch1scA', 6, 1, 'Part 1 - General Enforcement Regulations', NULL),
 ('ti21st-ch1scApn1sn1', 'ti21st-ch1scApn1', 7, 1, '1.1 General.',
  'The regulations of this part apply to food, drugs, devices and cosmetics offered for import or held for sale.'),
 ('ti21st-ch1scB', 'ti21st-ch1', 5, 2, 'Subchapter B - Food for Human Consumption', NULL),
 ('ti21st-ch1scBpn101', 'ti21st-ch1scB', 6, 101, 'Part 101 - Food Labeling', NULL),
 ('ti21st-ch1scBpn101sn1', 'ti21st-ch1scBpn101', 7, 1, '101.1 Principal display panel of package form food.',
  'The principal display panel is the part of a label that is most likely to be shown to the consumer at retail sale.'),
 ('ti21st-ch1scBpn101sn3', 'ti21st-ch1scBpn101', 7, 3, '101.3 Identity labeling of food in packaged form.',
  'The principal display panel of a food in package form shall bear the common or usual name of the food as one of its principal features.'),
 ('ti21st-ch1scBpn101sn9', 'ti21st-ch1scBpn101', 7, 9, '101.9 Nutrition labeling of food.',
  'Nutrition information relating to food shall be provided for all products intended for human consumption and offered for sale, per serving of the food, including the calories and the amounts of fat, sodium, carbohydrate and protein.');
