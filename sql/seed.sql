-- Seed data for a run: global settings, a parent and a child company, templates, number banks,
-- the fax server, roles and the uploader. Loaded after the schema.
set search_path = cube;

insert into settings_global (applicationdbname, baseurl, defaultcompanyid, rightfaxserverip, rightfaxdbname, inboundgroupcode,
    adusername, addomainstring, adpass, emailserver, fromemail, accountsdeptemail, timerinterval, invitationexpirydays,
    limitgroupcodes, defaultroutetype, enablenumberbank, sendemails, enableusername, contactsubject)
values ('CUBE', 'http://portal.cube.example', 1, '127.0.0.1', 'RightFax', 'CUBEIN',
    'importer', 'LDAP://127.0.0.1:389/DC=cube,DC=local', 'importer', '127.0.0.1', 'noreply@cube.example', 'accounts@cube.example', 1, 14,
    false, '12', true, true, true, 'Contact');

insert into company (id, name, parentid, levelid, isagent, groupcode, serverid, requestconfirmation, outboundconfirmed,
    phone, physicaladdress, postaladdress, url, createdby, updatedby, datecreated, dateupdated)
values (1, 'Cube', null, 1, true, 'CUBE', 1, true, true, '0215550000', '1 Main Road', 'PO Box 1', 'portal.cube.example', 'seed', 'seed', now(), now()),
       (2, 'Acme', 1, 2, false, 'ACME', 1, true, true, '0215550200', '2 Side Road', 'PO Box 2', null, 'seed', 'seed', now(), now());
select setval(pg_get_serial_sequence('company', 'id'), 2);

insert into setting (companyid, email_header, email_footer, invitation_email_body, welcome_email, product_request_email,
    product_activation_email, product_request_email_address, from_email_address, support_email_address)
values (1, '<html><body>', '</body></html>',
    '<p>Dear {Name}, {Company} invites you to fax to e-mail: {Link} (until {ExpiryDate}).</p>',
    '<p>Welcome {Name}. Your fax number is {Fax}, your username {Username} and your password {Password}.</p>',
    '<p>{Name} ({Username}) asks for outbound faxing.</p>',
    '<p>Outbound faxing is active for {Name} ({Username}).</p>',
    'provisioning@cube.example', 'noreply@cube.example', 'support@cube.example'),
       (2, '', '', '', '', '', '', 'provisioning@acme.example', 'fax@acme.example', '');

insert into systememailtemplates (templatename, template)
values ('User Import', '<p>Dear {Name},</p><p>Your import of {Date} for {Company} has been actioned:</p><p>{ImportLog}</p>');

insert into format (id, name) values (1, 'PDF'), (2, 'TIFF');
select setval(pg_get_serial_sequence('format', 'id'), 2);

insert into numberbank (id, name) values (1, '086'), (2, '087'), (3, 'Geographic');
select setval(pg_get_serial_sequence('numberbank', 'id'), 3);
insert into numbers (numberbankid, fax) select 1, (865550100 + n)::text from generate_series(0, 19) n;
insert into numbers (numberbankid, fax) select 2, (875550100 + n)::text from generate_series(0, 19) n;
insert into conversion (numberbank, startnumber, endnumber, code, numberofdigits)
values (1, 865550000, 865559999, '2786', 7), (2, 875550000, 875559999, '2787', 7), (3, 100000000, 999999999, '27', 9);

insert into servers (id, username, password) values (1, 'rfadmin', 'rfadmin');
insert into servertype (id, isalternate, isextension) values (1, true, false);
insert into alternateservers (serverid, servertypeid, ipaddress, priority, connectionstring, serverguid)
values (1, 1, '127.0.0.1', 1, null, '6f1c2b1e-3a4d-4e5f-8a9b-0c1d2e3f4a5b');

-- Membership application and roles (sql/aspnet.sql). The providers run with applicationName "/".
-- Membership.CreateUser and Roles.CreateRole create the application on first use, but
-- Roles.AddUserToRole / IsUserInRole need it (and the roles) to exist already.

insert into aspnet_applications (applicationname, loweredapplicationname, applicationid, description)
values ('/', '/', 'a5c1e0d2-0000-4000-8000-000000000001', null);

-- The service's roles, plus one role per company, named by the company's ID (seeded companies 1 and 2).
insert into aspnet_roles (applicationid, roleid, rolename, loweredrolename)
select a.applicationid, gen_random_uuid(), r.name, lower(r.name)
  from aspnet_applications a
 cross join (values ('Inbound'), ('Outbound'), ('ApprovedOutbound'), ('Administrators'), ('1'), ('2')) as r (name)
 where a.loweredapplicationname = '/';

-- The uploader of the imports: a membership user of the parent company.
select * from aspnet_membership_createuser(applicationname => '/', username => 'uploader', password => 'uploader1',
    passwordsalt => '', email => 'uploader@cube.example', currenttimeutc => now()::timestamp, createdate => now()::timestamp,
    userid => 'c0ffee00-0000-4000-8000-000000000001');
insert into userdata (userid, username, firstname, surname, fax, notificationemail, reference, companyid, companytypeid, formatid,
    promotions, sendlogindetails, deleted, createdby, updatedby, dateupdated)
values ('c0ffee00-0000-4000-8000-000000000001', 'uploader', 'Una', 'Uploader', '0215550001', 'uploader@cube.example', 'UP1', 1, 1, 1,
    false, true, false, 'seed', 'seed', now());

-- RightFax groups for the seeded companies' GroupCodes, each also with "IN" appended (the group of
-- users without approved outbound faxing). notifytype 13 = ntDeliveryConfirmation (1) Or
-- ntFaxReceiptConfirmation (4) Or ntFaxSentConfirmation (8), as ADHelper.FixGroup creates them;
-- faxes are kept 30 days.
insert into rightfax.groups (groupid, notifytype, faxagedeleted, faxagefailed, faxageincomplete, faxagenew, faxagereceived, faxagesent)
values ('CUBE', 13, 30, 30, 30, 30, 30, 30),
       ('CUBEIN', 13, 30, 30, 30, 30, 30, 30),
       ('ACME', 13, 30, 30, 30, 30, 30, 30),
       ('ACMEIN', 13, 30, 30, 30, 30, 30, 30);
