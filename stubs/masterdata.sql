-- Stand-in master data: what the rest of the hospital system keeps (hospital and store parameters, users and
-- their rights, suppliers, manufacturers, items with the store's stock, taxes, financial years).
insert into hospital values ('H1', 'CITY HOSPITAL', 2);
insert into pharmacystore values ('ST1', 'H1', 'MAIN PHARMACY', 3, 'N', 60, 'S'), ('ST2', 'H1', 'WARD STORE', 0, 'Y', 30, 'N');
insert into users values ('U1', 'ANNA STOREKEEPER'), ('U2', 'BEN CLERK');
insert into usermenu values ('H1', 'U1', 'PS', 'ALLOW_DELETE_QUOTATION'), ('H1', 'U1', 'PS', 'ALLOW_EDIT_QUOTATION'), ('H1', 'U2', 'OP', 'ALLOW_EDIT_QUOTATION');
insert into finyear values ('2025-26', '2025-04-01', '2026-03-31'), ('2026-27', '2026-04-01', '2027-03-31'), ('2027-28', '2027-04-01', '2028-03-31');
insert into supplier values ('S1', 'MEDLINE DISTRIBUTORS'), ('S2', 'HEALTHWAY TRADERS'), ('S3', 'NORTH PHARMA SUPPLY');
insert into supplierstore values ('S1', 'ST1'), ('S2', 'ST1'), ('S3', 'ST2');
insert into medmanuf values ('M1', 'ACME LABS', 'ACME'), ('M2', 'BETA PHARMACEUTICALS', 'BETA'), ('M3', 'CURE HEALTHCARE', 'CURE');
insert into medcategory values ('C1', 'TAB', 'Y', 'Y'), ('C2', 'SYR', 'Y', 'N');
insert into units values ('N1', 'NOS'), ('N2', 'BTL');
insert into meddesc values
  ('I1', 'PARACETAMOL 500MG TAB', 'PCM500', '500MG', 'P', 'F', 'M', 'C1', 'N1', 'M1'),
  ('I2', 'AMOXICILLIN 250MG CAP', 'AMX250', '250MG', 'P', 'F', 'M', 'C1', 'N1', 'M2'),
  ('I3', 'COUGH SYRUP 100ML', 'CSY100', '100ML', 'P', 'F', 'M', 'C2', 'N2', 'M3'),
  ('I4', 'PARACETAMOL SYRUP 60ML', 'PCMSY60', '60ML', 'P', 'F', 'M', 'C2', 'N2', 'M1');
insert into itemstore values ('I1', 'ST1', 1200, 1.5, 2.25, 2.5), ('I2', 'ST1', 300, 4.2, 6, 6), ('I3', 'ST1', 40, 55, 80, 80),
  ('I4', 'ST1', 0, 18, 25, 25), ('I1', 'ST2', 100, 1.6, 2.25, 2.5);
insert into supplieritem values ('S1', 'I1'), ('S1', 'I3'), ('S2', 'I2');
insert into taxes values ('T1', 'GST 12% PURCHASE', 12, 0, 12, 'N'), ('T2', 'GST 5% ON MRP', 0, 5, 5, 'Y'), ('T3', 'GST 18% PURCHASE', 18, 0, 18, 'Y');
