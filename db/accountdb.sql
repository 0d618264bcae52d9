-- Billing database (AccountDBEntities). Table and column names are the entity and property names.

CREATE TABLE "AccountDictionary" (
    "AccountDictionaryId" serial PRIMARY KEY,
    "Name" text NOT NULL,
    "Value" text,
    "Description" text
);

CREATE TABLE "AccountServiceStatus" (
    "AccountStatusId" integer PRIMARY KEY,
    "Name" text NOT NULL
);

CREATE TABLE "Addresses" (
    "AddressId" serial PRIMARY KEY,
    "Line1" text,
    "Line2" text,
    "City" text,
    "State" text,
    "Zip" text,
    "Country" text
);

CREATE TABLE "Contacts" (
    "ContactId" serial PRIMARY KEY,
    "FirstName" text,
    "MiddleName" text,
    "LastName" text,
    "EmailAddress" text,
    "PrimaryPhone" text,
    "SecondaryPhone" text,
    "FaxNumber" text
);

CREATE TABLE "Services" (
    "ServiceId" serial PRIMARY KEY,
    "Name" text NOT NULL,
    "DisplayText" text,
    "QBProductId" text,
    "IsActive" boolean NOT NULL DEFAULT true
);

CREATE TABLE "ServicePricing" (
    "ServicePricingId" serial PRIMARY KEY,
    "ServiceId" integer REFERENCES "Services",
    "Count" integer NOT NULL,
    "PricingOperator" text NOT NULL,
    "Price" numeric NOT NULL
);

CREATE TABLE "Accounts" (
    "AccountId" serial PRIMARY KEY,
    "CompanyName" text,
    "UserName" text,
    "Password" text,
    "LoginToken" uuid NOT NULL,
    "QBAccountId" text,
    "GatewayCustomerId" integer NOT NULL DEFAULT 0,
    "GatewayGroupId" text,
    "CreatedDate" timestamp NOT NULL DEFAULT now(),
    "AddressId" integer REFERENCES "Addresses",
    "ContactId" integer REFERENCES "Contacts"
);

CREATE TABLE "AdminUsers" (
    "UserId" uuid PRIMARY KEY,
    "Login" text NOT NULL,
    "Password" text,
    "IsAccountManager" boolean,
    "ContactId" integer REFERENCES "Contacts"
);

CREATE TABLE "AccountManagers" (
    "AccountManagerId" serial PRIMARY KEY,
    "AccountId" integer REFERENCES "Accounts",
    "UserId" uuid REFERENCES "AdminUsers"
);

CREATE TABLE "AccountPaymentMethods" (
    "AccountPaymentMethodId" serial PRIMARY KEY,
    "AccountId" integer REFERENCES "Accounts",
    "ContactId" integer REFERENCES "Contacts",
    "AddressId" integer REFERENCES "Addresses",
    "PaymentMethodType" integer NOT NULL,
    "GatewayPayerId" integer NOT NULL DEFAULT 0,
    "CardNumber" text,
    "ExpirationMonth" integer,
    "ExpirationYear" integer,
    "RoutingNumber" text,
    "AccountNumber" text,
    "AccountType" text,
    "IsDisabled" boolean NOT NULL DEFAULT false,
    "CreatedDate" timestamp NOT NULL DEFAULT now(),
    "UpdatedDate" timestamp,
    "UpdatedBy" text
);

CREATE TABLE "AccountServices" (
    "AccountServiceId" serial PRIMARY KEY,
    "AccountId" integer REFERENCES "Accounts",
    "ServiceId" integer REFERENCES "Services",
    "AccountPaymentMethodId" integer REFERENCES "AccountPaymentMethods",
    "AccountStatusId" integer REFERENCES "AccountServiceStatus",
    "BSCId" integer NOT NULL DEFAULT 0,
    "Discount" numeric NOT NULL DEFAULT 0,
    "DiscountExpireDate" timestamp,
    "InitialBillDate" timestamp NOT NULL,
    "CreatedDate" timestamp NOT NULL DEFAULT now()
);

CREATE TABLE "Invoices" (
    "InvoiceId" serial PRIMARY KEY,
    "AccountId" integer REFERENCES "Accounts",
    "AccountPaymentMethodId" integer REFERENCES "AccountPaymentMethods",
    "InvoiceDate" timestamp NOT NULL,
    "InvoiceStatus" integer NOT NULL,
    "InvoiceAmount" numeric NOT NULL DEFAULT 0,
    "QBInvoiceNumber" text,
    "QBPaymentRecord" boolean,
    "CreatedDate" timestamp NOT NULL DEFAULT now(),
    "UpdatedDate" timestamp
);

CREATE TABLE "LineItems" (
    "LineItemId" serial PRIMARY KEY,
    "InvoiceId" integer REFERENCES "Invoices",
    "AccountServiceId" integer REFERENCES "AccountServices",
    "AccountPaymentMethodId" integer REFERENCES "AccountPaymentMethods",
    "Price" numeric NOT NULL,
    "Comments" text,
    "QBProductId" text
);

CREATE TABLE "Transactions" (
    "TransactionId" serial PRIMARY KEY,
    "InvoiceId" integer REFERENCES "Invoices",
    "TransactionDate" timestamp NOT NULL,
    "TransactionAmount" numeric NOT NULL,
    "GatewayTransactionId" integer NOT NULL,
    "Description" text,
    "IsSuccessful" boolean NOT NULL,
    "TransactionType" integer NOT NULL,
    "QBInvoiceNumber" text
);

-- Objects.ServiceStatus values.
INSERT INTO "AccountServiceStatus" ("AccountStatusId", "Name") VALUES
    (1, 'Active'),
    (2, 'Cancelled'),
    (3, 'Suspended'),
    (4, 'Connected');
