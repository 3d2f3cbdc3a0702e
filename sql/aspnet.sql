-- ASP.NET membership and role tables and procedures (PostgreSQL dialect), loaded with search_path=cube
-- after sql/cube.sql, behind the SQL Server stand-in.
--
-- Callers: Mono 6.8's System.Web.Security.SqlMembershipProvider and SqlRoleProvider (their own
-- implementation, not the reference source), which call stored procedures with
-- CommandType.StoredProcedure, and the service's own SQL / LINQ to SQL, which read aspnet_users and
-- aspnet_membership directly.
--
-- Conventions shared with the stand-in (stubs/SqlServer): names unquoted (lower-case); a procedure is a function of the
-- same name whose arguments are the parameter names without "@"; a result set is RETURNS TABLE
-- (status 0); a return status alone is RETURNS integer; output parameters are OUT / INOUT arguments,
-- with the return status in an OUT argument named returnvalue. Every input argument has a default, so a
-- parameter that the client leaves out (SqlClient sends a .NET null as DEFAULT) is harmless.
-- The argument names (username, email, userid, ...) are also column names: the PL/pgSQL bodies resolve
-- a bare name to the argument (#variable_conflict use_variable) and qualify every column by an alias.
--
-- Passwords are stored as the provider hands them over; with passwordFormat="Clear" (format 0) that is
-- the password itself, which the service reads back from aspnet_membership.password.
-- E-mail addresses are not unique: uniqueness is only checked when the provider sends @UniqueEmail = 1.

-- ---------------------------------------------------------------- tables

create table aspnet_applications (
    applicationname        varchar(256) not null,
    loweredapplicationname varchar(256) not null constraint aspnet_applications_loweredname_key unique,
    applicationid          uuid not null default gen_random_uuid() primary key,
    description            varchar(256)
);

create table aspnet_users (
    applicationid    uuid not null references aspnet_applications (applicationid),
    userid           uuid not null default gen_random_uuid() primary key,
    username         varchar(256) not null,
    loweredusername  varchar(256) not null,
    mobilealias      varchar(16),
    isanonymous      boolean not null default false,
    lastactivitydate timestamp not null,
    constraint aspnet_users_applicationid_loweredusername_key unique (applicationid, loweredusername)
);

create table aspnet_membership (
    applicationid                          uuid not null references aspnet_applications (applicationid),
    userid                                 uuid not null primary key references aspnet_users (userid),
    password                               varchar(128) not null,
    passwordformat                         integer not null default 0,
    passwordsalt                           varchar(128) not null,
    mobilepin                              varchar(16),
    email                                  varchar(256),
    loweredemail                           varchar(256),
    passwordquestion                       varchar(256),
    passwordanswer                         varchar(128),
    isapproved                             boolean not null,
    islockedout                            boolean not null,
    createdate                             timestamp not null,
    lastlogindate                          timestamp not null,
    lastpasswordchangeddate                timestamp not null,
    lastlockoutdate                        timestamp not null,
    failedpasswordattemptcount             integer not null,
    failedpasswordattemptwindowstart       timestamp not null,
    failedpasswordanswerattemptcount       integer not null,
    failedpasswordanswerattemptwindowstart timestamp not null,
    comment                                text
);
create index aspnet_membership_index on aspnet_membership (applicationid, loweredemail);

create table aspnet_roles (
    applicationid   uuid not null references aspnet_applications (applicationid),
    roleid          uuid not null default gen_random_uuid() primary key,
    rolename        varchar(256) not null,
    loweredrolename varchar(256) not null,
    description     varchar(256),
    constraint aspnet_roles_applicationid_loweredrolename_key unique (applicationid, loweredrolename)
);

create table aspnet_usersinroles (
    userid uuid not null references aspnet_users (userid),
    roleid uuid not null references aspnet_roles (roleid),
    primary key (userid, roleid)
);
create index aspnet_usersinroles_index on aspnet_usersinroles (roleid);

-- Checked by both providers (aspnet_CheckSchemaVersion) before their first call.
create table aspnet_schemaversions (
    feature                 varchar(128) not null,
    compatibleschemaversion varchar(128) not null,
    iscurrentversion        boolean not null,
    primary key (feature, compatibleschemaversion)
);
insert into aspnet_schemaversions (feature, compatibleschemaversion, iscurrentversion)
values ('common', '1', true), ('membership', '1', true), ('role manager', '1', true);

-- ---------------------------------------------------------------- common

-- EXEC aspnet_CheckSchemaVersion @Feature, @CompatibleSchemaVersion; RETURN 0 when installed, else 1.
create function aspnet_checkschemaversion(feature text default null, compatibleschemaversion text default null)
returns integer language plpgsql as $$
#variable_conflict use_variable
begin
    if exists (select 1 from aspnet_schemaversions v
               where v.feature = lower(aspnet_checkschemaversion.feature)
                 and v.compatibleschemaversion = aspnet_checkschemaversion.compatibleschemaversion) then
        return 0;
    end if;
    return 1;
end $$;

-- aspnet_Applications_CreateApplication @ApplicationName, @ApplicationId OUTPUT: the application's id,
-- created on first use.
create function aspnet_applications_createapplication(applicationname text default null, out applicationid uuid)
language plpgsql as $$
#variable_conflict use_variable
begin
    select a.applicationid into applicationid
      from aspnet_applications a where a.loweredapplicationname = lower(applicationname);
    if applicationid is null then
        insert into aspnet_applications (applicationname, loweredapplicationname, applicationid)
        values (applicationname, lower(applicationname), gen_random_uuid())
        on conflict on constraint aspnet_applications_loweredname_key do nothing;
        select a.applicationid into applicationid
          from aspnet_applications a where a.loweredapplicationname = lower(applicationname);
    end if;
end $$;

-- ---------------------------------------------------------------- membership

-- Membership.CreateUser. RETURN 0 ok, 6 duplicate user name, 7 duplicate e-mail (only when
-- @UniqueEmail = 1), 10 duplicate provider user key. @UserId is INPUT/OUTPUT.
create function aspnet_membership_createuser(
    applicationname text default null, username text default null, password text default null,
    passwordsalt text default null, email text default null, passwordquestion text default null,
    passwordanswer text default null, isapproved boolean default true, currenttimeutc timestamp default null,
    createdate timestamp default null, uniqueemail boolean default false, passwordformat integer default 0,
    inout userid uuid default null, out returnvalue integer)
language plpgsql as $$
#variable_conflict use_variable
declare
    appid uuid;
    newuserid uuid;
    newusercreated boolean;
    created timestamp := coalesce(currenttimeutc, now() at time zone 'utc');
    never constant timestamp := timestamp '1754-01-01';
begin
    appid := aspnet_applications_createapplication(applicationname);

    -- Every check comes before the first write, so a refused user leaves no row behind (SQL Server's
    -- procedure rolls its transaction back instead).
    select u.userid into newuserid
      from aspnet_users u where u.loweredusername = lower(username) and u.applicationid = appid;

    if newuserid is null then
        -- as aspnet_Users_CreateUser: a given user id that is already taken is a duplicate key
        newuserid := coalesce(userid, gen_random_uuid());
        if exists (select 1 from aspnet_users u where u.userid = newuserid) then
            returnvalue := 10;
            return;
        end if;
        newusercreated := true;
    else
        newusercreated := false;
        if userid is not null and newuserid <> userid then
            returnvalue := 6;
            return;
        end if;
        if exists (select 1 from aspnet_membership m where m.userid = newuserid) then
            returnvalue := 6;
            return;
        end if;
    end if;

    if uniqueemail and exists (select 1 from aspnet_membership m
                               where m.applicationid = appid and m.loweredemail = lower(email)) then
        returnvalue := 7;
        return;
    end if;

    userid := newuserid;
    if newusercreated then
        insert into aspnet_users (applicationid, userid, username, loweredusername, isanonymous, lastactivitydate)
        values (appid, newuserid, username, lower(username), false, created);
    else
        update aspnet_users u set lastactivitydate = created where u.userid = newuserid;
    end if;

    insert into aspnet_membership (applicationid, userid, password, passwordsalt, email, loweredemail,
        passwordquestion, passwordanswer, passwordformat, isapproved, islockedout, createdate, lastlogindate,
        lastpasswordchangeddate, lastlockoutdate, failedpasswordattemptcount, failedpasswordattemptwindowstart,
        failedpasswordanswerattemptcount, failedpasswordanswerattemptwindowstart)
    values (appid, newuserid, password, coalesce(passwordsalt, ''), email, lower(email),
        passwordquestion, passwordanswer, coalesce(passwordformat, 0), coalesce(isapproved, true), false, created, created,
        created, never, 0, never, 0, never);

    returnvalue := 0;
end $$;

-- Membership.GetUser(name): Email, PasswordQuestion, Comment, IsApproved, CreateDate, LastLoginDate,
-- LastActivityDate, LastPasswordChangedDate, UserId, IsLockedOut, LastLockoutDate (read by position).
create function aspnet_membership_getuserbyname(
    applicationname text default null, username text default null, currenttimeutc timestamp default null,
    updatelastactivity boolean default false)
returns table (email varchar, passwordquestion varchar, comment text, isapproved boolean, createdate timestamp,
               lastlogindate timestamp, lastactivitydate timestamp, lastpasswordchangeddate timestamp,
               userid uuid, islockedout boolean, lastlockoutdate timestamp)
language plpgsql as $$
#variable_conflict use_variable
declare
    uid uuid;
begin
    select u.userid into uid
      from aspnet_applications a join aspnet_users u on u.applicationid = a.applicationid
                                 join aspnet_membership m on m.userid = u.userid
     where a.loweredapplicationname = lower(applicationname) and u.loweredusername = lower(username);
    if uid is null then
        return;
    end if;
    if updatelastactivity then
        update aspnet_users u set lastactivitydate = coalesce(currenttimeutc, u.lastactivitydate) where u.userid = uid;
    end if;
    return query
    select m.email, m.passwordquestion, m.comment, m.isapproved, m.createdate, m.lastlogindate, u.lastactivitydate,
           m.lastpasswordchangeddate, u.userid, m.islockedout, m.lastlockoutdate
      from aspnet_users u join aspnet_membership m on m.userid = u.userid
     where u.userid = uid;
end $$;

-- Membership.GetUser(providerUserKey): as above with UserName in place of UserId (position 8).
create function aspnet_membership_getuserbyuserid(
    userid uuid default null, currenttimeutc timestamp default null, updatelastactivity boolean default false)
returns table (email varchar, passwordquestion varchar, comment text, isapproved boolean, createdate timestamp,
               lastlogindate timestamp, lastactivitydate timestamp, lastpasswordchangeddate timestamp,
               username varchar, islockedout boolean, lastlockoutdate timestamp)
language plpgsql as $$
#variable_conflict use_variable
declare
    uid uuid := aspnet_membership_getuserbyuserid.userid;
begin
    if updatelastactivity then
        update aspnet_users u set lastactivitydate = coalesce(currenttimeutc, u.lastactivitydate) where u.userid = uid;
    end if;
    return query
    select m.email, m.passwordquestion, m.comment, m.isapproved, m.createdate, m.lastlogindate, u.lastactivitydate,
           m.lastpasswordchangeddate, u.username, m.islockedout, m.lastlockoutdate
      from aspnet_users u join aspnet_membership m on m.userid = u.userid
     where u.userid = uid;
end $$;

-- Membership.GetUserNameByEmail: the user names with that e-mail (case-insensitive); the provider takes
-- the first row. Several accounts may share an address: the oldest account comes first.
create function aspnet_membership_getuserbyemail(applicationname text default null, email text default null)
returns table (username varchar)
language sql stable as $$
    select u.username
      from aspnet_applications a join aspnet_users u on u.applicationid = a.applicationid
                                 join aspnet_membership m on m.userid = u.userid
     where a.loweredapplicationname = lower(aspnet_membership_getuserbyemail.applicationname)
       and ((aspnet_membership_getuserbyemail.email is null and m.email is null)
            or m.loweredemail = lower(aspnet_membership_getuserbyemail.email))
     order by m.createdate, u.username
$$;

-- Read by the provider before it validates or returns a password: Password, PasswordFormat,
-- PasswordSalt, FailedPasswordAttemptCount, FailedPasswordAnswerAttemptCount, IsApproved,
-- LastLoginDate, LastActivityDate. No row for an unknown (status 1) or locked-out (status 99) user.
create function aspnet_membership_getpasswordwithformat(
    applicationname text default null, username text default null,
    updatelastloginactivitydate boolean default false, currenttimeutc timestamp default null)
returns table (password varchar, passwordformat integer, passwordsalt varchar, failedpasswordattemptcount integer,
               failedpasswordanswerattemptcount integer, isapproved boolean, lastlogindate timestamp,
               lastactivitydate timestamp)
language plpgsql as $$
#variable_conflict use_variable
declare
    r record;
begin
    select u.userid, m.islockedout, m.password, m.passwordformat, m.passwordsalt, m.failedpasswordattemptcount,
           m.failedpasswordanswerattemptcount, m.isapproved, m.lastlogindate, u.lastactivitydate
      into r
      from aspnet_applications a join aspnet_users u on u.applicationid = a.applicationid
                                 join aspnet_membership m on m.userid = u.userid
     where a.loweredapplicationname = lower(applicationname) and u.loweredusername = lower(username);
    if r.userid is null or r.islockedout then
        return;
    end if;
    return query select r.password::varchar, r.passwordformat::integer, r.passwordsalt::varchar,
                        r.failedpasswordattemptcount::integer, r.failedpasswordanswerattemptcount::integer,
                        r.isapproved::boolean, r.lastlogindate::timestamp, r.lastactivitydate::timestamp;
    if updatelastloginactivitydate and r.isapproved then
        update aspnet_membership m set lastlogindate = currenttimeutc where m.userid = r.userid;
        update aspnet_users u set lastactivitydate = currenttimeutc where u.userid = r.userid;
    end if;
end $$;

-- MembershipUser.GetPassword(): one row (Password, PasswordFormat). No row when the user is unknown
-- (status 1), locked out (99) or the answer given is wrong (3; failed answers are counted and lock the
-- account at MaxInvalidPasswordAttempts). With no question and answer the provider sends a NULL answer.
create function aspnet_membership_getpassword(
    applicationname text default null, username text default null, maxinvalidpasswordattempts integer default 5,
    passwordattemptwindow integer default 10, currenttimeutc timestamp default null, passwordanswer text default null)
returns table (password varchar, passwordformat integer)
language plpgsql as $$
#variable_conflict use_variable
declare
    r record;
    failcount integer;
    windowstart timestamp;
    lockedout boolean;
    lockoutdate timestamp;
    now_utc timestamp := coalesce(currenttimeutc, now() at time zone 'utc');
begin
    select u.userid, m.password, m.passwordanswer, m.passwordformat, m.islockedout, m.lastlockoutdate,
           m.failedpasswordanswerattemptcount, m.failedpasswordanswerattemptwindowstart
      into r
      from aspnet_applications a join aspnet_users u on u.applicationid = a.applicationid
                                 join aspnet_membership m on m.userid = u.userid
     where a.loweredapplicationname = lower(applicationname) and u.loweredusername = lower(username)
       for update of m;
    if r.userid is null or r.islockedout then
        return;
    end if;
    if passwordanswer is not null then
        failcount := r.failedpasswordanswerattemptcount;
        windowstart := r.failedpasswordanswerattemptwindowstart;
        lockedout := r.islockedout;
        lockoutdate := r.lastlockoutdate;
        if r.passwordanswer is null or lower(r.passwordanswer) <> lower(passwordanswer) then
            if now_utc > windowstart + make_interval(mins => passwordattemptwindow) then
                failcount := 1;
            else
                failcount := failcount + 1;
            end if;
            windowstart := now_utc;
            if failcount >= maxinvalidpasswordattempts then
                lockedout := true;
                lockoutdate := now_utc;
            end if;
            update aspnet_membership m
               set islockedout = lockedout, lastlockoutdate = lockoutdate,
                   failedpasswordanswerattemptcount = failcount, failedpasswordanswerattemptwindowstart = windowstart
             where m.userid = r.userid;
            return;
        end if;
        if failcount > 0 then
            update aspnet_membership m
               set failedpasswordanswerattemptcount = 0,
                   failedpasswordanswerattemptwindowstart = timestamp '1754-01-01'
             where m.userid = r.userid;
        end if;
    end if;
    return query select r.password::varchar, r.passwordformat::integer;
end $$;

-- Membership.DeleteUser(name, deleteAllRelatedData). @TablesToDeleteFrom: 1 membership, 2 roles,
-- 4 profile, 8 personalization (no such tables here); the aspnet_users row goes only when all four bits
-- are set (deleteAllRelatedData = True sends 15). @NumTablesDeletedFrom (OUTPUT) counts the tables that
-- lost a row; the provider reports success only when it is not 0. RETURN 0.
create function aspnet_users_deleteuser(
    applicationname text default null, username text default null, tablestodeletefrom integer default 1,
    out numtablesdeletedfrom integer, out returnvalue integer)
language plpgsql as $$
#variable_conflict use_variable
declare
    uid uuid;
    n integer;
begin
    numtablesdeletedfrom := 0;
    returnvalue := 0;
    select u.userid into uid
      from aspnet_applications a join aspnet_users u on u.applicationid = a.applicationid
     where a.loweredapplicationname = lower(applicationname) and u.loweredusername = lower(username);
    if uid is null then
        return;
    end if;
    if tablestodeletefrom & 1 <> 0 then
        delete from aspnet_membership m where m.userid = uid;
        get diagnostics n = row_count;
        if n <> 0 then numtablesdeletedfrom := numtablesdeletedfrom + 1; end if;
    end if;
    if tablestodeletefrom & 2 <> 0 then
        delete from aspnet_usersinroles ur where ur.userid = uid;
        get diagnostics n = row_count;
        if n <> 0 then numtablesdeletedfrom := numtablesdeletedfrom + 1; end if;
    end if;
    if tablestodeletefrom & 15 = 15 then
        delete from aspnet_users u where u.userid = uid;
        get diagnostics n = row_count;
        if n <> 0 then numtablesdeletedfrom := numtablesdeletedfrom + 1; end if;
    end if;
end $$;

-- ---------------------------------------------------------------- roles

-- Roles.CreateRole. RETURN 1 when the role exists, else 0.
create function aspnet_roles_createrole(applicationname text default null, rolename text default null)
returns integer language plpgsql as $$
#variable_conflict use_variable
declare
    appid uuid := aspnet_applications_createapplication(applicationname);
begin
    if exists (select 1 from aspnet_roles r where r.applicationid = appid and r.loweredrolename = lower(rolename)) then
        return 1;
    end if;
    insert into aspnet_roles (applicationid, roleid, rolename, loweredrolename)
    values (appid, gen_random_uuid(), rolename, lower(rolename));
    return 0;
end $$;

-- Roles.AddUserToRole(s) / AddUsersToRole(s): @UserNames and @RoleNames are comma-separated.
-- RETURN 0 ok, 2 unknown application or role, 3 a user is already in one of the roles (nothing is
-- added then). User names without an aspnet_users row get one (as SQL Server's procedure does).
create function aspnet_usersinroles_adduserstoroles(
    applicationname text default null, usernames text default null, rolenames text default null,
    currenttimeutc timestamp default null)
returns integer language plpgsql as $$
#variable_conflict use_variable
declare
    appid uuid;
    roleids uuid[];
    userids uuid[];
    names text[];
    missing text[];
    nm text;
    uid uuid;
begin
    select a.applicationid into appid from aspnet_applications a where a.loweredapplicationname = lower(applicationname);
    if appid is null then
        return 2;
    end if;

    select array_agg(distinct lower(trim(x))) into names from unnest(string_to_array(rolenames, ',')) x;
    select array_agg(r.roleid) into roleids
      from aspnet_roles r where r.applicationid = appid and r.loweredrolename = any (names);
    if coalesce(cardinality(roleids), 0) <> coalesce(cardinality(names), 0) then
        return 2;
    end if;

    userids := '{}';
    missing := '{}';
    for nm in select distinct trim(x) from unnest(string_to_array(usernames, ',')) x loop
        uid := null;
        select u.userid into uid from aspnet_users u where u.applicationid = appid and u.loweredusername = lower(nm);
        if uid is null then
            missing := missing || nm;
        else
            userids := userids || uid;
        end if;
    end loop;

    if exists (select 1 from aspnet_usersinroles ur where ur.userid = any (userids) and ur.roleid = any (roleids)) then
        return 3;
    end if;

    foreach nm in array missing loop
        uid := gen_random_uuid();
        insert into aspnet_users (applicationid, userid, username, loweredusername, isanonymous, lastactivitydate)
        values (appid, uid, nm, lower(nm), false, coalesce(currenttimeutc, now() at time zone 'utc'));
        userids := userids || uid;
    end loop;

    insert into aspnet_usersinroles (userid, roleid)
    select u, r from unnest(userids) u cross join unnest(roleids) r;
    return 0;
end $$;

-- Roles.IsUserInRole. RETURN 1 in the role, 0 not in it, 2 unknown application or user, 3 unknown role.
create function aspnet_usersinroles_isuserinrole(
    applicationname text default null, username text default null, rolename text default null)
returns integer language plpgsql as $$
#variable_conflict use_variable
declare
    appid uuid;
    uid uuid;
    rid uuid;
begin
    select a.applicationid into appid from aspnet_applications a where a.loweredapplicationname = lower(applicationname);
    if appid is null then
        return 2;
    end if;
    select u.userid into uid from aspnet_users u where u.applicationid = appid and u.loweredusername = lower(username);
    if uid is null then
        return 2;
    end if;
    select r.roleid into rid from aspnet_roles r where r.applicationid = appid and r.loweredrolename = lower(rolename);
    if rid is null then
        return 3;
    end if;
    if exists (select 1 from aspnet_usersinroles ur where ur.userid = uid and ur.roleid = rid) then
        return 1;
    end if;
    return 0;
end $$;
