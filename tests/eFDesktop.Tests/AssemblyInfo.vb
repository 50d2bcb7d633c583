' The screens share the program's default form instances, its settings and one data stand-in port:
' the tests run one at a time (the attribute is set in the linked QBTestCompany.vb).
