-- The seed a first start needs: the default association, the web-service methods vendors are
-- granted, and one administrator vendor (also the TIMSS vendor) with a generated password and block.
INSERT INTO association (name, defaulturl, isdefault) VALUES ('Association', 'http://127.0.0.1:8080/member/', true);

INSERT INTO webservice (id, name) VALUES
    (1, 'AuthorizeAccess'),
    (2, 'CustomerTokenDecrypt'),
    (3, 'SSOCustomerAuthenticate'),
    (4, 'SSOCustomerDoesVendorCustomerExist'),
    (5, 'SSOCustomerGet'),
    (6, 'SSOCustomerGetByEmail'),
    (7, 'SSOCustomerGetByUsername'),
    (8, 'SSOCustomerLogout'),
    (9, 'SSOCustomerPasswordIsStrong'),
    (10, 'SSOCustomerRegister'),
    (11, 'SSOCustomerRegisterAndSetIdentifier'),
    (12, 'SSOCustomerTokenIsValid'),
    (13, 'SSOCustomerUpdateEmail'),
    (14, 'SSOCustomerUpdateEmailByTimssID'),
    (15, 'SSOCustomerUpdateEmailByUserName'),
    (16, 'SSOCustomerUpdatePassword'),
    (17, 'SSOCustomerUpdatePasswordByTimssID'),
    (18, 'SSOCustomerUpdatePasswordByUserName'),
    (19, 'SSOCustomerUpdateUserName'),
    (20, 'SSOCustomerUpdateUserNameByTimssID'),
    (21, 'SSODeleteAnonymizedCustomer'),
    (22, 'SSODeleteDuplicateCustomer'),
    (23, 'SSOEnableDisableCustomerAccount'),
    (24, 'SSOSendPasswordReset'),
    (25, 'SSOSendPasswordResetByUserName'),
    (26, 'TIMSSCustomerIdentifierGet'),
    (27, 'TIMSSCustomerIdentifierSet'),
    (28, 'VendorSSOCustomerIdentifierGet'),
    (29, 'VendorSSOCustomerIdentifierSet'),
    (30, 'VendorTokenEncrypt'),
    (31, 'SSOCustomerGetByCustomerToken'),
    (32, 'SSOCustomerRegisterLogin'),
    (33, 'SSOCustomerRegisterWithRandomPassword'),
    (34, 'CustomerAuthenticateAndGetId'),
    (35, 'CustomerAuthenticateAndGetCustomerInfo'),
    (36, 'CustomerAuthenticateAndGetVendorCustomerId');

INSERT INTO vendor (id, name, identifier, username, password, block, addoper, adddate, istimssvendor, isadminvendor, emailaddress)
VALUES (1, 'Administrator', 1, 'admin', upper(md5(random()::text)), upper(md5(random()::text)), 'SETUP', now(), true, true, 'ssoadmin@sso.example');

-- The administrator vendor is granted every web-service method.
INSERT INTO vendorwebservicesecurity (vendorid, webserviceid, grantaccess, addoper, adddate)
SELECT 1, id, 1, 'SETUP', now() FROM webservice;
