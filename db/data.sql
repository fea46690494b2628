-- Demo data: every job of the Discharge Entry screen can be tried on these rows. Times are relative
-- to now, so a fresh load is always consistent.

insert into hospital values ('H1', 'City Hospital'), ('H2', 'Lake Hospital');
-- H1 asks for the death date on this screen; H2 sends an Expired discharge to Death Entry.
insert into ipparam values ('H1', 'N', 0, 'Y'), ('H2', 'Y', 0, 'Y');

insert into users values
  ('U001', 'Anita Rao', 'H1'),      -- may add and delete discharges
  ('U002', 'Ben Das', 'H1'),        -- no rights on this screen
  ('U003', 'Chris Paul', 'H2'),     -- may add and delete discharges in H2
  ('U004', 'Divya Menon', 'H1');    -- billing clerk
insert into userrights values
  ('U001', 'IP', 'DISCHARGEENTRY', 'H1', 'Y', 'Y'),
  ('U003', 'IP', 'DISCHARGEENTRY', 'H2', 'Y', 'Y');

insert into salutation values ('01', 'Mr.'), ('02', 'Mrs.'), ('03', 'Ms.');
insert into occupation values ('01', 'Teacher'), ('02', 'Engineer'), ('03', 'Retired');
insert into region values ('01', 'Kochi'), ('02', 'Chennai');
insert into doctor values ('D01', 'Dr. Meera Nair'), ('D02', 'Dr. Arun Kumar');
insert into roomcategory values ('RC1', 'General Ward'), ('RC2', 'Private Room');
insert into nursestation values ('NS1', 'Station 1');
insert into admitreason values ('RS1', 'Observation'), ('RS2', 'Surgery');
insert into outlet values ('O1', 'Main Pharmacy', 'Central Pharmacy'), ('O2', 'Ward Store', 'Ward Pharmacy');
insert into theatre values ('T1', 'Theatre 1'), ('T2', 'Theatre 2');
insert into bed select 'B' || n, 'Bed ' || n, 'RC1', 'NS1', 'V' from generate_series(101, 130) n;

insert into patient values
  ('P0001', '01', 'John Mathew', '12 Palm Street', 'MG Road', 'Kadavanthra', 'Ernakulam', '01', '682020', '9000000001', 'Indian', '01', 'M', 54, 2, 3, 'RE1'),
  ('P0002', '02', 'Mary Joseph', '4 Lake View', 'Beach Road', 'Fort', 'Ernakulam', '01', '682001', '9000000002', 'Indian', '02', 'F', 41, 0, 10, 'RE1'),
  ('P0003', '01', 'Peter Paul', '8 Hill Lane', 'Church Road', 'Aluva', 'Ernakulam', '01', '683101', '9000000003', 'Indian', '03', 'M', 67, 5, 1, 'RE1'),
  ('P0004', '02', 'Susan Thomas', '21 Rose Villa', 'Temple Road', 'Vyttila', 'Ernakulam', '01', '682019', '9000000004', 'Indian', '01', 'F', 35, 1, 0, 'RE1'),
  ('P0005', '01', 'Ravi Shankar', '3 Green Park', 'Anna Salai', 'T Nagar', 'Chennai', '02', '600017', '9000000005', 'Indian', '02', 'M', 29, 8, 2, 'RE1'),
  ('P0006', '03', 'Lucy George', '17 Sea Breeze', 'Marine Drive', 'Ernakulam', 'Ernakulam', '01', '682031', '9000000006', 'Indian', '01', 'F', 23, 4, 4, 'RE1'),
  ('P0007', '01', 'Hari Menon', '9 Coconut Grove', 'NH Bypass', 'Edappally', 'Ernakulam', '01', '682024', '9000000007', 'Indian', '03', 'M', 80, 0, 0, 'RE1'),
  ('P0008', '02', 'Anna Varghese', '5 River Side', 'Canal Road', 'Kaloor', 'Ernakulam', '01', '682017', '9000000008', 'Indian', '01', 'F', 48, 6, 6, 'RE1'),
  ('P0009', '01', 'Tom Jacob', '30 Old Market', 'Main Road', 'Angamaly', 'Ernakulam', '01', '683572', '9000000009', 'Indian', '03', 'M', 76, 3, 12, 'RE1'),
  ('P0010', '03', 'Grace Kurian', '14 Park Avenue', 'College Road', 'Kakkanad', 'Ernakulam', '01', '682030', '9000000010', 'Indian', '02', 'F', 31, 9, 9, 'RE1'),
  ('P0011', '01', 'Sam Wilson', '2 Bay Road', 'OMR', 'Adyar', 'Chennai', '02', '600020', '9000000011', 'Indian', '02', 'M', 45, 0, 5, 'RE1'),
  ('P0012', '02', 'Nina Roy', '6 Lotus Court', 'Link Road', 'Palarivattom', 'Ernakulam', '01', '682025', '9000000012', 'Indian', '01', 'F', 52, 7, 7, 'RE1'),
  ('P0013', '01', 'Omar Khan', '11 Spice Lane', 'Bazaar Road', 'Mattancherry', 'Ernakulam', '01', '682002', '9000000013', 'Indian', '02', 'M', 38, 2, 2, 'RE1'),
  ('P0014', '01', 'Vijay Pillai', '19 Elm Street', 'Station Road', 'Thrissur', 'Thrissur', '01', '680001', '9000000014', 'Indian', '01', 'M', 60, 1, 1, 'RE1'),
  ('P0015', '02', 'Rekha Iyer', '27 Mango Lane', 'Mall Road', 'Edappally', 'Ernakulam', '01', '682024', '9000000015', 'Indian', '03', 'F', 70, 0, 20, 'RE1'),
  ('P0016', '01', 'Arjun Nair', '40 Harbour View', 'Willingdon Island', 'Kochi', 'Ernakulam', '01', '682003', '9000000016', 'Indian', '02', 'M', 27, 3, 3, 'RE1'),
  ('P0018', '02', 'Meena Joseph', '15 Canal View', 'Boat Jetty Road', 'Ernakulam', 'Ernakulam', '01', '682011', '9000000018', 'Indian', '01', 'F', 44, 1, 8, 'RE1'),
  ('P0019', '01', 'Joseph Antony', '22 Fort Road', 'Beach Road', 'Fort Kochi', 'Ernakulam', '01', '682001', '9000000019', 'Indian', '03', 'M', 66, 2, 2, 'RE1'),
  ('P0020', '02', 'Sara Mathew', '3 Palace Road', 'Hill Palace', 'Tripunithura', 'Ernakulam', '01', '682301', '9000000020', 'Indian', '01', 'F', 39, 5, 5, 'RE1'),
  ('P0017', '01', 'Kiran Das', '8 Temple Street', 'Park Road', 'Kaloor', 'Ernakulam', '01', '682017', '9000000017', 'Indian', '02', 'M', 58, 4, 4, 'RE1');

-- Admissions. P0008 has none. P0006, P0007, P0012, P0013 and P0016 are discharged already.
insert into ipadmission (ip_no, pt_no, mh_code, ipd_date, do_code, bd_code, rc_code, ns_code, rs_code, ipc_custapprovalno, ipd_custapprovaldt, ipd_disc, ipc_status, ipc_disdocode, ipc_disus_code)
select 'IP' || substr(pt_no, 2), pt_no, mh, date_trunc('second', now()) - (days || ' days')::interval, 'D01', bed, 'RC1', 'NS1', 'RS1', 'APR-' || substr(pt_no, 2),
       date_trunc('day', now()) - (days || ' days')::interval,
       case when status is null then null else date_trunc('second', now()) - interval '1 day' end, status, case when status is null then null else 'D01' end,
       case when status is null then null else 'U001' end
from (values ('P0001', 'H1', 5, 'B101', null), ('P0002', 'H1', 6, 'B102', null), ('P0003', 'H1', 4, 'B103', null), ('P0004', 'H1', 7, 'B104', null),
             ('P0005', 'H1', 3, 'B105', null), ('P0006', 'H1', 9, 'B106', 'R'), ('P0007', 'H1', 8, 'B107', 'E'), ('P0009', 'H1', 2, 'B109', null),
             ('P0010', 'H1', 4, 'B110', null), ('P0011', 'H2', 3, 'B111', null), ('P0012', 'H1', 10, 'B112', 'R'), ('P0013', 'H1', 6, 'B113', 'Q'),
             ('P0014', 'H1', 5, 'B114', null), ('P0015', 'H1', 5, 'B115', null), ('P0016', 'H1', 9, 'B116', 'R'), ('P0017', 'H1', 6, 'B117', null), ('P0018', 'H1', 2, 'B118', null),
             ('P0019', 'H1', 3, 'B119', null), ('P0020', 'H1', 7, 'B120', 'R')) a(pt_no, mh, days, bed, status);
update bed set bdc_status = 'O' where bd_code in (select bd_code from ipadmission where ipd_disc is null);

-- Room allocations: open while admitted, released with type D on discharge. P0001 and P0017 moved beds once.
insert into rmall select 'RM' || substr(ip_no, 3), ip_no, bd_code, ipd_date, case when ipd_disc is null then null else 'D' end, ipd_disc from ipadmission;
update rmall set rmd_occupdate = rmd_occupdate + interval '1 day' where ip_no in ('IP0001', 'IP0017');
insert into rmall select 'RM' || substr(ip_no, 3) || 'A', ip_no, case when ip_no = 'IP0001' then 'B121' else 'B122' end, ipd_date, 'T', ipd_date + interval '1 day'
from ipadmission where ip_no in ('IP0001', 'IP0017');

-- Deaths: P0009 died during the admission; P0007's death entry was started in OP.
insert into deathregister (dr_slno, pt_no, ip_no, ptc_ptname, drd_death, drc_mhcode, us_code, drc_source) values
  ('DR9001', 'P0009', 'IP0009', 'Tom Jacob', date_trunc('second', now()) - interval '3 hours', 'H1', 'U001', 'IP'),
  ('DR9002', 'P0007', 'IP0007', 'Hari Menon', date_trunc('second', now()) - interval '2 days', 'H1', 'U001', 'OP');

-- Bills: P0004 (admitted) and P0012 (discharged) are billed; U004 is preparing P0005's bill.
insert into dischargebill values ('DMC001', 'IP0004', 'N'), ('DMC002', 'IP0012', 'N');
update ipadmission set ipc_disbillprocess_uscode = 'U004' where ip_no = 'IP0005';
insert into bedcleaning values ('BC001', 'IP0016', 'C');

insert into oprequest values ('OPR001', 'P0010', 'N'), ('OPR002', 'P0001', 'Y');

-- Requests. IP0002 has some in every status; P0003 and P0013 have one pending.
insert into drugreq values
  ('DR1001', 'P', 'IP0002', now() - interval '5 days', 'U001', 'O1', 'C', null, null),
  ('DR1002', 'P', 'IP0002', now() - interval '2 days', 'U001', 'O1', 'P', null, null),
  ('DR1003', 'P', 'IP0002', now() - interval '4 days', 'U001', 'O2', 'P', 'C', 'U001'),
  ('DR1004', 'M', 'IP0002', now() - interval '4 days', 'U001', 'O1', 'C', null, null),
  ('DR1005', 'M', 'IP0002', now() - interval '1 days', 'U001', 'O1', 'P', null, null),
  ('DR1006', 'M', 'IP0002', now() - interval '3 days', 'U001', 'O2', 'P', 'Y', 'U001'),
  ('DR1007', 'P', 'IP0003', now() - interval '1 days', 'U001', 'O1', 'P', null, null),
  ('DR1008', 'P', 'IP0002', now() - interval '1 days', 'U001', 'O2', 'P', null, null);
insert into drugreqdet values
  ('DR1001', 'B5001', 'Paracetamol 500 mg', 10), ('DR1001', 'B5001', 'Amoxicillin 250 mg', 14),
  ('DR1002', 'B5002', 'Pantoprazole 40 mg', 5), ('DR1002', 'B5002', 'Ondansetron 4 mg', 3),
  ('DR1003', 'B5003', 'Cetirizine 10 mg', 7),
  ('DR1004', 'B5004', 'Amoxicillin 250 mg', 4),
  ('DR1005', 'B5005', 'Paracetamol 500 mg', 2),
  ('DR1006', 'B5006', 'Ondansetron 4 mg', 1),
  ('DR1007', 'B5007', 'Metformin 500 mg', 6),
  ('DR1008', 'B5008', 'Vitamin C 500 mg', 10);
insert into procreq values
  ('PR2001', 'IP0002', now() - interval '5 days', 'U001', 'O1', 'C', null, null),
  ('PR2002', 'IP0002', now() - interval '1 days', 'U001', 'O1', 'P', null, null),
  ('PR2003', 'IP0002', now() - interval '3 days', 'U001', 'O1', 'P', 'C', 'U001'),
  ('PR2004', 'IP0013', now() - interval '7 days', 'U001', 'O1', 'P', null, null);
insert into procreqdet values
  ('PR2001', 'B6001', 'Complete Blood Count', 1), ('PR2001', 'B6001', 'Chest X-Ray', 1),
  ('PR2002', 'B6002', 'ECG', 1), ('PR2003', 'B6003', 'Ultrasound Abdomen', 1), ('PR2004', 'B6004', 'Lipid Profile', 1);
insert into surgeryreq values
  ('SR3001', 'IP0002', now() - interval '5 days', 'Appendectomy', now() - interval '4 days', 'D02', 'U001', 'O1', 'H', 'D', null, now() - interval '4 days', 2),
  ('SR3002', 'IP0002', now() - interval '1 days', 'Hernia Repair', now() + interval '2 days', 'D02', 'U001', 'O1', 'L', 'R', null, null, null),
  ('SR3003', 'IP0002', now() - interval '2 days', 'Cataract Surgery', now() + interval '3 days', 'D02', 'U001', 'O1', 'L', 'A', null, null, null),
  ('SR3004', 'IP0002', now() - interval '3 days', 'Knee Arthroscopy', now() + interval '1 days', 'D02', 'U001', 'O1', 'H', 'S', null, null, null),
  ('SR3005', 'IP0002', now() - interval '4 days', 'Tonsillectomy', now() - interval '1 days', 'D02', 'U001', 'O1', 'L', 'C', 'U001', null, null);
insert into theatrebooking values
  ('TB4001', 'SR3001', 'T1', now() - interval '4 days', now() - interval '5 days', now() - interval '4 days' + interval '2 hours', 'D02', 'N'),
  ('TB4002', 'SR3004', 'T2', now() + interval '1 days', now() - interval '2 days', now() + interval '1 days' + interval '1 hour', 'D02', 'N');
insert into kot values ('KOT501', 'IP0002', now() - interval '1 days', 'P'), ('KOT502', 'IP0002', now() - interval '3 days', 'C');

-- P0015's and P0019's pending requests are there to be cancelled.
insert into drugreq values
  ('DR1009', 'P', 'IP0015', now() - interval '1 days', 'U001', 'O1', 'P', null, null),
  ('DR1010', 'M', 'IP0015', now() - interval '1 days', 'U001', 'O1', 'P', null, null);
insert into drugreq values ('DR1011', 'P', 'IP0019', now() - interval '1 days', 'U001', 'O1', 'P', null, null);
insert into drugreqdet values ('DR1009', 'B5009', 'Aspirin 75 mg', 30), ('DR1010', 'B5010', 'Aspirin 75 mg', 5), ('DR1011', 'B5011', 'Insulin 10 ml', 1);
insert into procreq values ('PR2005', 'IP0015', now() - interval '1 days', 'U001', 'O1', 'P', null, null);
insert into procreqdet values ('PR2005', 'B6005', 'Thyroid Profile', 1);
insert into surgeryreq values
  ('SR3006', 'IP0015', now() - interval '1 days', 'Hip Replacement', now() + interval '4 days', 'D02', 'U001', 'O1', 'H', 'R', null, null, null),
  ('SR3007', 'IP0015', now() - interval '2 days', 'Gall Bladder Removal', now() + interval '2 days', 'D02', 'U001', 'O1', 'L', 'S', null, null, null);
insert into theatrebooking values ('TB4003', 'SR3007', 'T1', now() + interval '2 days', now() - interval '1 days', now() + interval '2 days' + interval '2 hours', 'D02', 'N');
