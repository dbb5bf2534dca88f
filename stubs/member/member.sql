-- Stand-in for the member system's (Personify) database: members, their subscriptions and the functions
-- the role screen calls through the data service (GetTableList, GetColumnList, ValidateSQLQuery).
-- Re-runnable: psql -d member -f member.sql (as the database's owner).

create table if not exists members (
    memberid text primary key,
    firstname text not null,
    lastname text not null,
    postalcode text,
    primaryemailaddress text
);

create table if not exists subscriptions (
    memberid text not null references members (memberid),
    productcode text not null,
    status text not null,
    primary key (memberid, productcode)
);

insert into members (memberid, firstname, lastname, postalcode, primaryemailaddress) values
    ('M1001', 'Alice', 'Smith', '19103', 'alice.smith@member.example'),
    ('M1002', 'Bob', 'Jones', '10001', 'bob.jones@member.example'),
    ('M1003', 'Carol', 'Brown', '60601', 'carol.brown@member.example'),
    ('M1004', 'David', 'Smith', '94105', 'david.smith@member.example')
on conflict (memberid) do nothing;

insert into subscriptions (memberid, productcode, status) values
    ('M1001', 'JOURNAL', 'A'),
    ('M1002', 'JOURNAL', 'A'),
    ('M1002', 'NEWSLETTER', 'I'),
    ('M1003', 'NEWSLETTER', 'A')
on conflict (memberid, productcode) do nothing;

-- The user tables of schema public.
create or replace function GetTableList()
returns table (table_name text) language sql stable as $$
    select t.table_name::text
    from information_schema.tables t
    where t.table_schema = 'public' and t.table_type = 'BASE TABLE'
    order by 1
$$;

-- The columns of one table of schema public, in their order.
create or replace function GetColumnList(ip_table_name text)
returns table (column_name text) language sql stable as $$
    select c.column_name::text
    from information_schema.columns c
    where c.table_schema = 'public' and lower(c.table_name) = lower(ip_table_name)
    order by c.ordinal_position
$$;

-- '0' when the query runs, else the database's error is raised (the data service passes it on). The query's effects are always undone: after it runs,
-- raising ZZ000 rolls the block back.
create or replace function ValidateSQLQuery(ip_sql_query text)
returns table (error_message_statement text) language plpgsql as $$
begin
    begin
        execute ip_sql_query;
        raise sqlstate 'ZZ000';
    exception
        when sqlstate 'ZZ000' then error_message_statement := '0';
        when others then raise;
    end;
    return next;
end
$$;
