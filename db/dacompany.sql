-- Database of one Dispatch Anywhere company (DACompanyEntities).

CREATE TABLE "CompanyInfo" (
    "Company_ID" serial PRIMARY KEY,
    "CompanyName" text
);

CREATE TABLE "WorkOrd" (
    "WorkOrd_ID" serial PRIMARY KEY,
    "WRecTime" timestamp NOT NULL
);
