Imports System.Threading

' Windows Forms wants every window of a run on one thread: the tests run one at a time on one STA thread.
<Assembly: Apartment(ApartmentState.STA)>
<Assembly: LevelOfParallelism(1)>
<Assembly: NonParallelizable>
