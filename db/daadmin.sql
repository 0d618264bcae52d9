-- Dispatch Anywhere admin database (DAAdminEntities).

CREATE TABLE "DACompany" (
    "BSCompany_ID" serial PRIMARY KEY,
    "CoName" text,
    "CoDAUserCount" smallint,
    "CoMainSQL" text,
    "CoDatabase" text
);

CREATE TABLE "LocateLog" (
    "LocateLog_ID" serial PRIMARY KEY,
    "BSCompany_ID" integer NOT NULL,
    "OperationType" text,
    "OperationDate" timestamp NOT NULL,
    "IsSuccess" boolean NOT NULL
);
