' 003 (selnevel) and the tests use this add-in's modules.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("selnevel")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ReceiptPrinter.Tests")>
