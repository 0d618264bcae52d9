-- TowMagic (DA Assistant) database (DAAssistantEntities).

CREATE TABLE "DAAUser" (
    "User_id" serial PRIMARY KEY,
    "Company" text,
    "BeaconProds" integer
);

CREATE TABLE "DAAUserMC" (
    "UserMC_ID" serial PRIMARY KEY,
    "User_ID" integer NOT NULL,
    "Company_ID" integer NOT NULL DEFAULT 0,
    "Contractor_ID" text NOT NULL,
    "BSMC_ID" integer NOT NULL,
    "DivName" text,
    "MCEnabled" boolean NOT NULL DEFAULT true,
    "AccountServiceId" integer
);

CREATE TABLE "DAAMC" (
    "MCKey" integer PRIMARY KEY,
    "BSMC_ID" integer NOT NULL
);

CREATE TABLE "DDCallLog" (
    "DDCall_ID" serial PRIMARY KEY,
    "User_ID" integer NOT NULL,
    "MCKey" integer NOT NULL,
    "BSMC_ID" integer NOT NULL,
    "Contractor_ID" text,
    "DDDSPTime" timestamp,
    "SourceType" integer NOT NULL DEFAULT 0
);
