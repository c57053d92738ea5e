// Stand-in for the ComponentOne print document library (C1.C1Preview): the preview control
// stand-in (C1.Win.C1Preview) reads the laid-out pages through the internal PagedView.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("C1.Win.C1Preview")]
