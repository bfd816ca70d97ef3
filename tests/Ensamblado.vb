Imports Xunit

' Las pruebas comparten la base y el sitio: corren una tras otra.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
